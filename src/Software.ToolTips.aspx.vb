' Partial page class for the software record screen. LoadToolTips fills in hover help for its
' fields and buttons, and two click handlers save pending edits before sending the browser to a
' search page or an attributes page. Every routine uses the same error switch, read from the
' session value "Tracing": when it is "False", errors are swallowed, and when it is anything else,
' errors are raised to the caller.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports Metal
Imports System.Web.UI.Page
Imports System.Web.UI.Control
Imports System.DateTime
Imports System.Double
Imports System.Xml.XPath
Imports System.Web.Mail
Imports System.Math

Partial Public Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' When tracing is off, any runtime error jumps to BlockName and the sub ends quietly, so
    ''' tooltips assigned before the failing line stay in place. Only the language value "English"
    ''' sets tooltips; for any other language, or when the session holds no language, the controls
    ''' keep whatever tooltips they already had.
    ''' </summary>
    Private Sub LoadToolTips()
        'Procedure 		: LoadToolTips
        'Description	: subroutine returns the associated Application level tooltip 
        If Session("Tracing") = "False" Then On Error GoTo BlockName
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to search Software"
            Softwares.ToolTip = "Click here to view Software Information"
            Associations.ToolTip = "Click here to create and view Software Associations"
            SoftwareAttachments.ToolTip = "Click here to add and view Software Attachments"
            Attributes.ToolTip = "Click here to manage Attribtues"
            SoftwareIDLabel.ToolTip = "Please enter a unique Software Identifier"
            Status.ToolTip = "Please specify the Status of the Software"
            StatusLabel.ToolTip = "Please specify the Status of the Software"
            Priority.ToolTip = "Please specify the Priority of the Software"
            PriorityLabel.ToolTip = "Please specify the Priority of the Software"
            SoftwareName.ToolTip = "Please specify the Software Name"
            SoftwareNameLabel.ToolTip = "Please specify the Software Name"
            ReasonLabel.ToolTip = "Please specify the Status Reason for the Status of the Software"
            Audit.ToolTip = "Please click here to see the Audit Information for this Software"
            TagNumber.ToolTip = "Please enter in the Tag Number"
            ModelNumber.ToolTip = "Please specify the Model Number for this Software"
            SerialNumber.ToolTip = "Please specify the Serial Number for this Software"
            PartNumber.ToolTip = "Please specify the Part Number for this Software"
            Tier1Label.ToolTip = "Please specify the Tier1 for this Software"
            Tier2Label.ToolTip = "Please specify the Tier2 for this Software"
            Tier3Label.ToolTip = "Please specify the Tier3 for this Software"
            Tier4Label.ToolTip = "Please specify the Tier4 for this Software"
            AuditDate.ToolTip = "Please specify the Audit Date for this Software"
            CompanyLabel.ToolTip = "Please specify the Company Name for this Software"
            BusinessUnitLabel.ToolTip = "Please specify the Business Unit for this Software"
            SiteLabel.ToolTip = "Please specify the Site for this Software"
            DepartmentLabel.ToolTip = "Please specify the Department for this Software"
            OrganizationLabel.ToolTip = "Please specify the Organization for this Software"
            AssignedToLabel.ToolTip = "Please specify the Individual Assigned to this Software"
            ReceivedDateLabel.ToolTip = "Please specify the Received Date of the Software"
            DeployedDateLabel.ToolTip = "Please specify the Deployed Date of the Software"
            ClearButton.ToolTip = "Click here to clear the Software information"
            SaveSoftware.ToolTip = "Click here to Save the Software"
            DeleteSoftware.ToolTip = "Click here to Delete the Software"
            DBID.ToolTip = "Unique Database Identifier"
            DBIDLabel.ToolTip = "Unique Database Identifier"
            Yes.ToolTip = "Click here to Confirm deleting the Software"
            No.ToolTip = "Click here to NOT delete the Software"
            Submitter.ToolTip = "This is the login that created this Software"
            SubmitDate.ToolTip = "This is the date that the Software was submitted"
            LastModifiedDate.ToolTip = "This is the date that the Software was last modified"
            LastModifiedBy.ToolTip = "This is the login that modified this Software"
            ' SearchButton was already given a tooltip above; this later assignment is the text it
            ' ends up with.
            SearchButton.ToolTip = "Click here to Search for Softwares"
            Components.ToolTip = "Click Here to View Licenses for this Software"
            Financing.ToolTip = "Click Here to View Finances for this Software"
            Schedule.ToolTip = "Click Here to View Schedule for this Software"
        End If
' Target of the error jump. It sits directly before End Sub, so a caught error exits without
' running anything else.
BlockName:
    End Sub

    ''' <summary>
    ''' Follows the same tracing rule. With tracing off, a failure in saving or redirecting is
    ''' swallowed and the user stays on this page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        'Procedure 		: SearchButton_Click
        'Description	: sub routine searches for the relevant software based on the search criteria entered
        If Session("Tracing") = "False" Then On Error GoTo BlockName
        ' Pending changes are saved first because Response.Redirect ends the current response, so
        ' no code placed after it on this page would run.
        SaveDirtyData()
        ' The relative URL is resolved against the folder of the current page.
        Response.Redirect("SoftwareSearch.aspx")
BlockName:
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only when attached to a control's event in
    ''' markup or with AddHandler.
    ''' </summary>
    Private Sub Attribute_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Procedure 		: Attribute_Click
        'Description	: sub routine saves pending changes and opens the software attributes page
        If Session("Tracing") = "False" Then On Error GoTo BlockName
        ' The save must come before the redirect, for the same reason as in SearchButton_Click.
        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")
' Target of the error jump, reached only when tracing is off and the save or the redirect fails.
BlockName:
    End Sub

End Class
