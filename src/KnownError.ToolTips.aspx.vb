' Code-behind for the known error page: one routine fills in hover text for the form's controls,
' and the search button's handler saves pending edits before sending the user to the search page.
' The handler relies on session values for tracing mode, a login flag and the message box title.
' It reports a failed save through a client script written into the ErrorMessage control.
Imports System.Web.UI

Partial Public Class KnownError
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Assigns fixed text to each control's ToolTip property. English is the only language handled,
    ''' so for any other language the tooltips are left unchanged.
    ''' </summary>
    Private Sub loadtooltips()
        ' Only the exact session value "English" fills the tooltips; any other value, or no value
        ' at all, skips the whole block.
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Current Page - Search Known Errors"
            KnownErrorButton.ToolTip = "Click here to create and update Known Errors"
            ResolutionButton.ToolTip = "Click here to create and update Known Errors"
            Worklogs.ToolTip = "Click here to create and update Worklogs"
            Associations.ToolTip = "Click here to view and update Associations"
            Attach.ToolTip = "Click here to view and update Attachments"
            Audit.ToolTip = "Click Here to view Audit"
            ViewAccessLabel.ToolTip = "Click here to select the View Access for this Known Error"
            StatusReasonLabel.ToolTip = "Click here to select the Status Reason for this Known Error"
            CategoryLabel.ToolTip = "Click here to select the Category for this Known Error"
            ImpactLabel.ToolTip = "Click here to select the Impact"
            UrgencyLabel.ToolTip = "Click here to select the Urgency"
            ManagerLabel.ToolTip = "Click here to select the Manager for this Known Error"
            VendorSLALabel.ToolTip = "Click here to select the Vendor SLA"
            Ticket.ToolTip = "Click here to enter in the Vendor Ticket Number"
            VendorContact.ToolTip = "Click here to enter in the Vendor Contact"
            VendorPhone.ToolTip = "Click here to enter in the Vendor Phone"
            VendorEmail.ToolTip = "Click here to enter in the Vendor Email"
            AssignedDate.ToolTip = "Click here to enter in the Assigned Date"


            SLALabel.ToolTip = "Click here to select the Vendor SLA"
            KnownErrorDBID.ToolTip = "Current KnownError ID"
            PriorityLabel.ToolTip = "Please select a Priority"
            StatusLabel.ToolTip = "Please select a Status"
            StartDate.ToolTip = "Please enter the Start Date for the Known Error"
            SLA.ToolTip = "Please select an SLA for the Known Error"
            ProductLabel.ToolTip = "Please select a Tier1"
            VersionLabel.ToolTip = "Please select a Tier2"
            Platformlabel.ToolTip = "Please select a Tier3"
            DatabaseLabel.ToolTip = "Please select a Tier4"
            Summary.ToolTip = "Please enter the Summary of this KnownError. Be brief and to the point, more information can be added in the Worklog."
            AssignedToLabel.ToolTip = "Please select an Agent to assign to this KnownError"
            AssignedToGroup.ToolTip = "Please select a Group to assign to this KnownError"
            Submitter.ToolTip = "The person whom originally created the KnownError"
            DeleteIncident.ToolTip = "Click here to delete the current KnownError"
            StartNewIncident.ToolTip = "Click here to start a new KnownError"
            SaveIncident.ToolTip = "Click here to save the KnownError"
            Assign.ToolTip = "Please select the Group to Assign to this KnownError"
            CompanyLabel.ToolTip = "Please select the Company for the Contact"
            YesButton.ToolTip = "Click here to confirm you want to delete the current KnownError"
            NoButton.ToolTip = "Click here to not delete the current KnownError"
            ' The statements run in order, so SearchButton ends up with this text rather than the
            ' text set at the top of the block.
            SearchButton.ToolTip = "Click here to Search for KnownErrors"
            SummaryLabel.ToolTip = "Please enter an KnownError Summary"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the KnownError"
            Categorizationlabel.ToolTip = "Information about how the KnownError has been Categorized"
            Priority.ToolTip = "Please select a Priority"
            CompanyDropDownList.ToolTip = "Please select a Company for this KnownError"

        End If
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' Errors are caught below only when tracing is set to "False"; with any other value they
        ' go up the call stack unhandled.
        If Session("Tracing") = "False" Then On Error GoTo errorhandler
        ' Removing the key first means the search page reads a freshly added "True" value.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        ' Pending edits are saved before leaving, so an error during the save stops the redirect
        ' and goes to the handler.
        SaveDirtyData()
        ' Redirect ends the response by raising ThreadAbortException, which also lands in the
        ' handler below when the handler is active.
        Response.Redirect("KnownErrorSearch.aspx")

' Reached only through On Error; the user is told that the changes could not be saved and stays
' on this page.
errorhandler:
        ' The abort is filtered out, so a successful redirect shows no message. Any other error
        ' writes a VBScript MsgBox block, titled from the session, into the ErrorMessage control.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The changes could not be saved. Please try again."", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
