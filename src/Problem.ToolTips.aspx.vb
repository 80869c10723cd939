' Part of the Problem page's code-behind, holding the Search button handler and the routine that
' sets control tooltips. The Search handler marks the session as just logged in, calls
' SaveDirtyData and then sends the browser to the problem search page. Any failure in those steps
' is turned into a VBScript message box written into the ErrorMessage control. LoadToolTip sets
' hover text on the page's buttons, labels and fields, but only when the session language is
' English. Both methods take their switches from session state: Tracing, MsgBoxTitle, Language and
' RecordLockIncidentID.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Partial Public Class Problem
    Inherits System.Web.UI.Page


#Region "Button Handlers"

    ''' <summary>
    ''' SaveDirtyData must run before the redirect, because Response.Redirect ends the response and
    ''' nothing after it in the normal path would run.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        ' Error trapping is switched on only when Tracing is exactly the string "False". With any
        ' other value, including an unset key, errors are not trapped here and propagate out of
        ' the handler.
        If Session("Tracing") = "False" Then
            On Error GoTo err_handler
        End If

        ' Removing the key before adding it replaces any earlier value, so the session holds
        ' exactly "True" under JustLoggedIn when the search page is requested.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        SaveDirtyData()
        ' Redirect ends the response by raising ThreadAbortException, which the trapped handler
        ' below receives like any other error.
        Response.Redirect("ProblemSearch.aspx")
' With the handler set, an error in the save or the redirect jumps here and is shown in a message,
' so a failed save or navigation is reported rather than ending the procedure quietly.
err_handler:
        ' The abort raised by Redirect is skipped, so a normal navigation shows no message box.
        ' For a real error, the description is escaped for a VBScript string literal: quotes are
        ' doubled, and CR and LF each become a space. For example, Bad "id" followed by CrLf and x
        ' becomes Bad ""id""  x, with two spaces.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub


#End Region


#Region "ToolTips"


    ''' <summary>
    ''' Every assignment sits inside the English check, so for any other Language value, or none,
    ''' the controls keep whatever tooltips they already had.
    ''' </summary>
    Private Sub LoadToolTip()

        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to Search for Problems."
            ProblemButton.ToolTip = "Click here to Create/View/Modify/Delete Problemss."
            ImpactedAreasButton.ToolTip = "Click here to Create/View/Modify/Delete  Impacted Areas."
            Worklogs.ToolTip = "Click here to Create/View/Modify/Delete Worklogs for this Problem."
            FinancesButton.ToolTip = "Click here to Create/View/Modify/Delete Finances for this Problem."
            Associations.ToolTip = "Click here to Create/View/Modify/Delete Associations for this Problem."
            AttachmentsButton.ToolTip = "Click here to Create/View/Modify/Delete  Attachments for this Problem."
            Audit.ToolTip = "Click here to View the Audit history for this Problem."

            ProductLabel.ToolTip = "Click here to select the Tier1 for a Problem"
            VersionLabel.ToolTip = "Click here to select the Tier2 for a Problem"
            Platformlabel.ToolTip = "Click here to select the Tier3 for a Problem"
            DatabaseLabel.ToolTip = "Click here to select the Tier4 for a Problem"

            UrgencyLabel.ToolTip = "Click here to select the Urgency for a Problem"
            ImpactLabel.ToolTip = "Click here to select the Impact for a Problem"
            PriorityLabel.ToolTip = "Click here to select the Priority for a Problem"
            SLALabel.ToolTip = "Click here to select the SLA for a Problem"

            ProblemID.ToolTip = "Current Problem ID"
            ProblemIDLabel.ToolTip = "Current ProblemID"
            ContactIDLabel.ToolTip = "Click here to select a Contact"
            StatusReasonLabel.ToolTip = "Click here to select a Status Reason"
            ProblemDriverLabel.ToolTip = "Click here to select the Problem Driver"
            CreateDate.ToolTip = "Click here to select the Create Date"
            LastModifiedBy.ToolTip = "Click here to select the Last Modified By"
            LastModifiedDate.ToolTip = "Click here to select the Last Modified Date"


            ' PriorityLabel was given a tooltip above, and this later assignment replaces it, so
            ' this is the text shown.
            PriorityLabel.ToolTip = "Please select a Priority"
            StatusLabel.ToolTip = "Please select a Status"
            SLA.ToolTip = "Please select an SLA for the Problem"

            ' These four Tier labels were also set a few lines earlier, and these later texts
            ' overwrite them.
            ProductLabel.ToolTip = "Please select a Tier1"
            VersionLabel.ToolTip = "Please select a Tier2"
            Platformlabel.ToolTip = "Please select a Tier3"
            DatabaseLabel.ToolTip = "Please select a Tier4"
            TargetResolutionDate.ToolTip = "Please enter the Target Resolution Date for the Problem"
            ProblemDriver.ToolTip = "Please select the Driver for the Problem"
            Sequence.ToolTip = "Please enter the Sequence as a whole Number. Used for relating this Problem to a Project."
            ContactInformation.ToolTip = "Please enter information about the person requesting service"
            Summary.ToolTip = "Please enter the Summary of this Problem. Be brief and to the point, more information can be added in the Worklog."
            AssignedToLabel.ToolTip = "Please select an Agent to assign to this Problem"
            AssignedToGroup.ToolTip = "Please select a Group to assign to this Problem"

            Submitter.ToolTip = "The person whom originally created the Problem"
            DeleteIncident.ToolTip = "Click here to delete the current Problem"
            StartNewProblem.ToolTip = "Click here to start a new Problem"
            SaveIncident.ToolTip = "Click here to save the Problem"
            Assign.ToolTip = "Please select the Group to Assign to this Problem"

            ContactID.ToolTip = "Please select a Contact"
            FirstName.ToolTip = "Please enter the First Name of the Contact"
            CompanyLabel.ToolTip = "Please select the Company for the Contact"
            BusinessUnitLabel.ToolTip = "Please select the Business Unit"
            SiteLabel.ToolTip = "Please select the Site"
            OrganizationLabel.ToolTip = "Plesae select the Organization"
            DepartmentLabel.ToolTip = "Please select the Department"
            LastName.ToolTip = "Please enter the Last Name of the Contact"
            Address.ToolTip = "Please enter the Address of the Contact"
            Phone.ToolTip = "Please enter the Phone Number of the Contact"
            City.ToolTip = "Please enter the City of the Contact"
            EMail.ToolTip = "Please enter the E-Mail of the Contact"
            State.ToolTip = "Please enter the State or Province of the Contact"
            Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
            YesButton.ToolTip = "Click here to confirm you want to delete the current Problem"
            NoButton.ToolTip = "Click here to not delete the current Problem"
            SearchButton.ToolTip = "Click here to Search for Problems"

            SummaryLabel.ToolTip = "Please enter an Problem Summary"
            ' ContactInformation already received a tooltip above, and this assignment replaces it
            ' with the final text.
            ContactInformation.ToolTip = "Please enter the information about the person requesting this Problem"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the Problem"
            Categorizationlabel.ToolTip = "Information about how the Problem has been Categorized"

            Priority.ToolTip = "Please select a Priority"

            VendorContact.ToolTip = "Please select a Vendor Contact"
            Ticket.ToolTip = "Please enter in a ticket"
            VendorEmail.ToolTip = "Please select a Vendor Email"
            VendorName.ToolTip = "Please select a Vendor Name"
            VendorPhone.ToolTip = "Please select a Vendor Phone"
            VendorSLALabel.ToolTip = "Please select the Vendor SLA"


            CompanyDropDownList.ToolTip = "Please select a Company for this Problem"

            AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"
            ' When an incident record lock is held in session, the tooltip names that incident ID.
            ' Otherwise it explains how to obtain the lock. Only the text changes here; this
            ' method does not touch the button's enabled state.
            If Not IsNothing(Session("RecordLockIncidentID")) Then
                RelateIncident.ToolTip = "Click here to Relate Incident " & Session("RecordLockIncidentID") & " to this Problem"
            Else
                RelateIncident.ToolTip = "Click here to Relate an Incident to this Problem. Please update an Incident first to get the Incident Recordlock, then this button will be enabled."


            End If
            ResolveRelatedIncidents.ToolTip = "Click here to Resolve Incidents 'Related To' this Problem. This will set their Status to 'Resolved' and the Incident Resolution to the Problem Resolution."
        End If

    End Sub

#End Region

End Class
