' Sets hover help text on the Asset page's buttons, fields and labels, and handles navigation
' buttons that call SaveDirtyData before redirecting to another page. The tooltip loader and each
' click handler share one error pattern. When the session's Tracing value is "False", any runtime
' error jumps to the L0 label at the end and the method quietly returns; otherwise errors reach
' the caller. The session's Language value decides whether any tooltip text is set.
Imports System.Web.UI

Partial Public Class Asset
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Sets ToolTip text on the page's controls. Only an English session gets text; for any other
    ''' Language value the block is skipped and each control keeps whatever ToolTip it already had.
    ''' Many fields get identical text on both the input and its matching label, so hovering either
    ''' one shows the same hint.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Tracing") = "False" Then
            ' With tracing off, a failure on any assignment below skips all the remaining ones, so
            ' controls after the failing one keep their earlier tooltips.
            On Error GoTo L0
        End If
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to search Assets"
            Assets.ToolTip = "Click here to view Asset Information"
            Associations.ToolTip = "Click here to create and view Asset Associations"
            AssetAttachments.ToolTip = "Click here to add and view Asset Attachments"
            OwnershipType.ToolTip = "Please enter in the Ownership Type"
            Attributes.ToolTip = "Click here to manage Attributes"
            AssetID.ToolTip = "Please enter a unique Asset Identifier"
            AssetIDLabel.ToolTip = "Please enter a unique Asset Identifier"
            Status.ToolTip = "Please specify the Status of the Asset"
            StatusLabel.ToolTip = "Please specify the Status of the Asset"
            Priority.ToolTip = "Please specify the Priority of the Asset"
            PriorityLabel.ToolTip = "Please specify the Priority of the Asset"
            AssetName.ToolTip = "Please specify the Asset Name"
            AssetNameLabel.ToolTip = "Please specify the Asset Name"
            Location.ToolTip = "Please specify the Location of the Asset"
            Comment.ToolTip = "Please specify a Comment or Note about the Asset"
            CommentLabel.ToolTip = "Please specify a Comment or Note about the Asset"
            BackupAssetID.ToolTip = "Please specify the Asset ID of this Assets backup Asset"
            BackupAssetIDLabel.ToolTip = "Please specify the Asset ID of this Assets backup Asset"
            ReasonLabel.ToolTip = "Please specify the Status Reason for the Status of the Asset"
            ClassLabel.ToolTip = "Please specify the Class for this Asset"
            TypeLabel.ToolTip = "Please specify the Type for the Asset"
            Audit.ToolTip = "Please click here to see the Audit Information for this Asset"
            ImpactLabel.ToolTip = "Please select the Impact for this Asset"
            TagNumber.ToolTip = "Please enter in the Tag Number"
            ModelNumber.ToolTip = "Please specify the Model Number for this Asset"
            SerialNumber.ToolTip = "Please specify the Serial Number for this Asset"
            PartNumber.ToolTip = "Please specify the Part Number for this Asset"
            MfgNameLabel.ToolTip = "Please specify the Manufacturer for this Asset"
            SupplierNameLabel.ToolTip = "Please specify the Supplier for this Asset"
            Version.ToolTip = "Please specify the Version for this Asset"
            SupportedLabel.ToolTip = "Please specify the Support for this Asset"
            ' OwnershipType was already given a tooltip above; this second assignment replaces it,
            ' so this is the text users see.
            OwnershipType.ToolTip = "Please specify the Ownership Type for this Asset"
            Tier1Label.ToolTip = "Please specify the Tier1 for this Asset"
            Tier2Label.ToolTip = "Please specify the Tier2 for this Asset"
            Tier3Label.ToolTip = "Please specify the Tier3 for this Asset"
            Tier4Label.ToolTip = "Please specify the Tier4 for this Asset"
            AvailabilityDate.ToolTip = "Please specify the Date of Availability for this Asset"
            ReturnDate.ToolTip = "Please specify the Return Date for this Asset"
            DisposalDate.ToolTip = "Please specify the Disposal Date for this Asset"
            AuditDate.ToolTip = "Please specify the Audit Date for this Asset"
            ReceivedDate.ToolTip = "Please specify the Received Date for this Asst"
            DeployedDate.ToolTip = "Please specify the Deployed Date for this Asset"
            CompanyLabel.ToolTip = "Please specify the Company Name for this Asset"
            BusinessUnitLabel.ToolTip = "Please specify the Business Unit for this Asset"
            SiteLabel.ToolTip = "Please specify the Site for this Asset"
            DepartmentLabel.ToolTip = "Please specify the Department for this Asset"
            OrganizationLabel.ToolTip = "Please specify the Organization for this Asset"
            AssignedToLabel.ToolTip = "Please specify the Individual Assigned to this Asset"
            ReceivedDateLabel.ToolTip = "Please specify the Received Date of the Asset"
            DeployedDateLabel.ToolTip = "Please specify the Deployed Date of the Asset"
            ClearButton.ToolTip = "Click here to clear the Asset information"
            SaveAsset.ToolTip = "Click here to Save the Asset"
            DeleteAsset.ToolTip = "Click here to Delete the Asset"
            DBID.ToolTip = "Unique Database Identifier"
            DBIDLabel.ToolTip = "Unique Database Identifier"
            Yes.ToolTip = "Click here to Confirm deleting the Asset"
            No.ToolTip = "Click here to NOT delete the Asset"
            Submitter.ToolTip = "This is the login that created this Asset"
            SubmitDate.ToolTip = "This is the date that the Asset was submitted"
            LastModifiedDate.ToolTip = "This is the date that the Asset was last modified"
            LastModifiedBy.ToolTip = "This is the login that modified this Asset"
            ' SearchButton also receives its text twice; this later string is the one that remains
            ' on the control.
            SearchButton.ToolTip = "Click here to Search for Assets"
            Components.ToolTip = "Click Here to View Components for this Asset"
            Financing.ToolTip = "Click Here to View Finances for this Asset"
            Schedule.ToolTip = "Click Here to View Schedule for this Asset"
        End If
' Target of the error handler; reaching it either by falling through or by an error simply ends
' the method.
L0:
    End Sub

    ''' <summary>
    ''' Handles the search button by saving first and then leaving for the asset search page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' Saving must come first, because Response.Redirect ends processing of this request and
        ' nothing after it runs. If the save raises an error while tracing is off, control jumps
        ' to L0 and the redirect is skipped, leaving the user on this page.
        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")
L0:
    End Sub


    ''' <summary>
    ''' Follows the same save-then-redirect pattern, targeting the incident page. It has no Handles
    ''' clause, so it runs only when attached to an event through AddHandler or page markup.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Incident.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Goes to the contact page after saving; with tracing off, a save failure cancels the
    ''' navigation.
    ''' </summary>
    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Contact.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Goes to the asset attributes page after saving pending edits.
    ''' </summary>
    Private Sub Attribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Goes to the company page after saving, with the same error rule as the other navigation
    ''' handlers.
    ''' </summary>
    Private Sub Company_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("Company.aspx")
L0:
    End Sub

End Class
