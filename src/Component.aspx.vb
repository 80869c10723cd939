' Code-behind for a component page that sets English tooltips on its controls and handles two
' navigation buttons. Each button handler first calls SaveDirtyData and then redirects to another
' page. When the session's Tracing value is "False", an error handler catches any failure and
' shows its text in a VBScript message box written into ErrorMessage. Both handlers read the same
' session values for tracing and for the message box title.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class c
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET binds each WithEvents field to the markup control with the same ID, and WithEvents
    ''' lets methods attach to its events through Handles clauses.
    ''' </summary>
    Protected WithEvents ComponentID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ComponentIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PartNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PartNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SerialNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SerialNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Model As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ModelLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Version As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Comment As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeployedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SaveComponent As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeleteComponent As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The tooltips set below call this text box the component's unique database identifier.
    ''' </summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The tooltips set below describe Yes as confirming a deletion and No as cancelling it.
    ''' </summary>
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ReceivedDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DeployedDate As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Sets tooltips only when Session("Language") equals "English". For any other value the
    ''' controls keep the tooltips they already have. Several controls are assigned more than once
    ''' in this method, and the last assignment is the one that remains.
    ''' </summary>
    Private Sub LoadToolTips()
        ' Session returns an Object, so this is a late-bound comparison against the string.
        If Session("Language") = "English" Then
            Me.SearchButton.ToolTip = "Click Here to Search Components"
            Me.Asset.ToolTip = "Click Here to View the Component Assets"
            Me.Attributes.ToolTip = "Click Here to Add/View the Attributes for this Component"
            Me.Finances.ToolTip = "Click Here to Add/View the Finances for this Component"
            Me.Associations.ToolTip = "Click Here to Add/View the Associations for this Component"
            Me.Attachments.ToolTip = "Click Here to Add/View the Attachments for this Component"
            Me.Audit.ToolTip = "Click Here to View the Audit History for this Component"
            Me.ComponentID.ToolTip = "Please specify a Unique Identifier for the Component"
            Me.ComponentIDLabel.ToolTip = "Please specify a Unique Identifier for the Component"
            Me.AssetID.ToolTip = "Please specify the Asset the Component belongs to"
            Me.AssetIDLabel.ToolTip = "Please specify the Asset the Component belongs to"
            Me.Status.ToolTip = "Please select a Status for the Component"
            Me.StatusLabel.ToolTip = " Please select a Status for the Component"
            Me.StatusReason.ToolTip = "Please select a Status Reason for the Component"
            Me.StatusReasonLabel.ToolTip = "Please select a Status Reason for the Component"
            Me.ComponentName.ToolTip = "Please enter in a Name for a Component"
            Me.Priority.ToolTip = "Please select a Priority for the Component"
            Me.PriorityLabel.ToolTip = "Please select a Priority for the Component"
            Me.Comment.ToolTip = "Please enter in a Comment for this Component"
            Me.Impact.ToolTip = "Please select an Impact for the Component"
            Me.ImpactLabel.ToolTip = "Please select an Impact for the Component"
            Me.TagNumber.ToolTip = "Please enter a Tag Number for the Component"
            Me.TagNumberLabel.ToolTip = "Please select a Tag Number for the Component"
            Me.SerialNumber.ToolTip = "Please enter in a Serial Number for this Component"
            Me.Model.ToolTip = "Please enter in a Model Number for this Component"
            Me.PartNumber.ToolTip = "Please enter in a Part Number for this Component"
            Me.ComponentClass.ToolTip = "Please select a Class for the Component"
            Me.ClassLabel.ToolTip = "Please select a Class for the Component"
            Me.Type.ToolTip = "Please select a Type for the Component"
            Me.TypeLabel.ToolTip = "Please select a Type for the Component"
            Me.MfgNameLabel.ToolTip = "Please enter in a Manufacturer Name for this Component"
            Me.SupplierNameLabel.ToolTip = "Please enter in a Supplier Name for this Component"
            Me.Version.ToolTip = "Please enter in a Version for this Component"
            Me.SupportedLabel.ToolTip = "Please enter in a Supported  Type for this Component"
            Me.Companylabel.ToolTip = "Please select a Company for the Component"
            Me.BusinessUnitLabel.ToolTip = "Please select a BusinessUnit for the Component"
            Me.SiteLabel.ToolTip = "Please select a Site for the Component"
            Me.OrganizationLabel.ToolTip = "Please select a Organization for the Component"
            Me.OwnershipType.ToolTip = "Please specify the OwnershipType for this Component"
            Me.DepartmentLabel.ToolTip = "Please select a Department for the Component"
            Me.AssignedToLabel.ToolTip = "Please select an Assigned To for the Component"
            Me.AvailabilityDate.ToolTip = "Please select an Availability Date for the Component"
            Me.AuditDate.ToolTip = "Please select an Audit Date for the Component"
            Me.ReturnDate.ToolTip = "Please select a Return Date for the Component"
            Me.DisposalDate.ToolTip = "Please select a Disposal Date for the Component"
            Me.ReceivedDate.ToolTip = "Please select a Received Date for the Component"
            Me.DeployedDate.ToolTip = "Please select a Deployed Date for the Component"
            Me.SubmitDate.ToolTip = "This is the Submit Date for the Component"
            Me.LastModifiedDate.ToolTip = "This is the Last Modified Date for the Component"

            ' These lines replace the tooltips set above for ComponentName, MfgNameLabel,
            ' SupplierNameLabel and SupportedLabel. For example, ComponentName ends this block
            ' with "Please select a Component Name for the Component".
            Me.ComponentName.ToolTip = "Please select a Component Name for the Component"
            Me.MfgNameLabel.ToolTip = "Please select a Manufacturer for the Component"
            Me.SupplierNameLabel.ToolTip = "Please select a Supplier Name for the Component"
            Me.SupportedLabel.ToolTip = "Please select a Supported for the Component"
            Me.Location.ToolTip = "Please select a Location for the Component"
            Me.Tier1Label.ToolTip = "Please select a Tier 1 for the Component"
            Me.Tier2Label.ToolTip = "Please select a Tier 2 for the Component"
            Me.Tier3Label.ToolTip = "Please select a Tier 3 for the Component"
            Me.Tier4Label.ToolTip = "Please select a Tier 4 for the Component"

            ' The Submitter and LastModifiedBy tooltips set here are replaced again further down,
            ' so these two lines have no lasting effect.
            Me.Submitter.ToolTip = "This is the Submitter for the Component"
            Me.LastModifiedBy.ToolTip = "This is the Last Modified for the Component"
            ' This block replaces the earlier tooltips for PartNumber, SerialNumber, Model,
            ' Version, Comment, AvailabilityDate, ReturnDate, DisposalDate, AuditDate, SubmitDate,
            ' Submitter, LastModifiedBy and LastModifiedDate.
            Me.PartNumber.ToolTip = "Please specify the Part number of the Component"
            Me.PartNumberLabel.ToolTip = "Please specify the Part number of the Component"
            Me.SerialNumber.ToolTip = "Please specify the Serial number of the Component"
            Me.SerialNumberLabel.ToolTip = "Please specify the Serial number of the Component"
            Me.Model.ToolTip = "Please specify the Model of the Component"
            Me.ModelLabel.ToolTip = "Please specify the Model of the Component"
            Me.Version.ToolTip = "Please specify the Version of the Component"
            Me.VersionLabel.ToolTip = "Please specify the Version of the Component"
            Me.SupplierName.ToolTip = "Please specify the Supplier of the Component"
            Me.Comment.ToolTip = "Please enter Comments or Notes about the Component"
            Me.CommentLabel.ToolTip = "Please enter Comments or Notes about the Component"
            Me.ReceivedDateLabel.ToolTip = "Please specify the Received Date of the Component"
            Me.DeployedDateLabel.ToolTip = "Please specify the Deployed Date of the Compoent"
            Me.AvailabilityDate.ToolTip = "Pleaes specify the Availability Date for the Component"
            Me.ReturnDate.ToolTip = "Please specify the Return Date for the Component"
            Me.DisposalDate.ToolTip = "Please specify the Disposal Date for the Component"
            Me.AuditDate.ToolTip = "Please specify the Audit Date for the Component"
            Me.DBID.ToolTip = "This is the unique identifier for the Component"
            Me.SubmitDate.ToolTip = "This is the Create Date for the Component"
            Me.Submitter.ToolTip = "This is the login that created this Component"
            Me.LastModifiedBy.ToolTip = "This is the login that last modified this Component "
            Me.LastModifiedDate.ToolTip = "This is the Date that this Component was last modified"

            ' DBID is set again here to "Unique Database Identifier", replacing the text set just
            ' above. SearchButton likewise replaces the tooltip given to it at the start of the
            ' method.
            Me.ClearButton.ToolTip = "Click here to clear the Component information"
            Me.SaveComponent.ToolTip = "Click here to Save the Component information"
            Me.DeleteComponent.ToolTip = "Click here to Delete the Component"
            Me.DBID.ToolTip = "Unique Database Identifier"
            Me.DBIDLabel.ToolTip = "Unique Database Identifier"
            Me.Yes.ToolTip = "Click here to Confirm deleting the Component"
            Me.No.ToolTip = "Click here to NOT delete the Component"
            Me.SearchButton.ToolTip = "Click here to search for Components"
        End If
    End Sub

    ''' <summary>
    ''' Runs on a click of SearchButton and takes the user to ComponentSearch.aspx after any pending
    ''' data has been handled.
    ''' </summary>
    Private Sub SearchButton_Click(sender As System.Object, e As System.EventArgs) Handles SearchButton.Click
        ' The handler is installed only when the session value equals "False". For any other value
        ' an error is not trapped here and reaches ASP.NET as an unhandled exception.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        SaveDirtyData()  'Determine if the user needs to be prompted to save their previous entry
        ' Response.Redirect with only a URL ends the response by throwing ThreadAbortException.
        ' With the handler installed, that exception jumps to Err_Handler.
        Response.Redirect("ComponentSearch.aspx")

        ' Keeps the normal path from falling through into the handler's code.
        Exit Sub

' With the handler installed, an error jumps here and is shown in a message. If SaveDirtyData
' fails, the redirect is never reached.
Err_Handler:
        ' ThreadAbortException is filtered out so that a normal redirect produces no message. For
        ' any other error, the description is escaped for a VBScript string. Each double quote is
        ' doubled, and each CR and each LF becomes a space. A description of `Bad "x"` followed by
        ' CR LF becomes `Bad ""x""` followed by two spaces. The result goes into a MsgBox call
        ' with the vbCritical style, using Session("MsgBoxTitle") as the title, and the browser
        ' runs the script when the page renders.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same pattern as the search handler, but the destination is ComponentAsset.aspx.
    ''' </summary>
    Private Sub Asset_Click(sender As System.Object, e As System.EventArgs) Handles Asset.Click

        ' As in the search handler, errors are trapped only when the session's Tracing value
        ' equals "False".
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        SaveDirtyData()  'Determine if the user needs to be prompted to save their previous entry
        ' This redirect also throws ThreadAbortException, which the handler below recognizes and
        ' does not report.
        Response.Redirect("ComponentAsset.aspx")

        ' Stops the success path before it reaches the handler label.
        Exit Sub

' A trapped error is shown in a message. If the failure came before the redirect, the redirect
' is not reached.
Err_Handler:
        ' Uses the same escaping and ThreadAbortException filter as the search handler. The
        ' message text depends only on Err.Description and the session title, so it does not say
        ' which button failed.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub
End Class
