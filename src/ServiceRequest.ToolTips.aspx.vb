' Sets hover text for the request page's fields and buttons, and handles the search button by
' saving pending changes before moving to the search page. The text is set only when the session
' language is "English"; for any other value the controls keep whatever tooltips they already had.
' The search click sets a session flag, calls SaveDirtyData and then redirects. A failure in that
' sequence shows a browser alert, but the thread abort that a redirect raises does not.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DataComm
Imports BindOracle
Imports System.Math
Imports SharedPrograms
Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each assignment overwrites the control's tooltip, so when a control is assigned more than
    ''' once, the last value is the one the user sees.
    ''' </summary>
    Private Sub LoadToolTip()
        ' This is a plain string match, so "english" or any other spelling skips the whole block.
        If Session("Language") = "English" Then
            IncidentID.ToolTip = "Current Request ID"
            IncidentIDLabel.ToolTip = "Current RequestID"
            PriorityLabel.ToolTip = "Please select a Priority"
            StatusLabel.ToolTip = "Please select a Status"
            StartDate.ToolTip = "Please enter the Start Date for the Request"
            SLA.ToolTip = "Please select an SLA for the Request"
            ProductLabel.ToolTip = "Please select the Tier 1"
            VersionLabel.ToolTip = "Please select the Tier 2"
            Platformlabel.ToolTip = "Please select the Tier 3"
            DatabaseLabel.ToolTip = "Please select the Tier 4"
            ResolutionDate.ToolTip = "Please enter the Resolution Date for the Request"
            CauseType.ToolTip = "Please select the Cause Type for the Request"
            Duration.ToolTip = "Duration is the difference between Start Date and Resolution Date according to Business Hours"
            ContactInformation.ToolTip = "Please enter information about the person requesting service"
            Summary.ToolTip = "Please enter the Summary of this Request. Be brief and to the point, more information can be added in the Worklog."
            Resolution.ToolTip = "Please enter the Resolution of this Request"
            AssignedToLabel.ToolTip = "Please select an Agent to assign to this Request"
            AssignedToGroup.ToolTip = "Please select a Group to assign to this Request"
            Submitter.ToolTip = "The person whom originally created the Request"
            StartNewIncident.ToolTip = "Click here to start a new Request"
            SaveIncident.ToolTip = "Click here to save the Request"
            Assign.ToolTip = "Please select the Group to Assign to this Request"
            ContactID.ToolTip = "Please select a Contact"
            FirstName.ToolTip = "Please enter the First Name of the Contact"
            CompanyLabel.ToolTip = "Please select the Company for the Contact"
            LastName.ToolTip = "Please enter the Last Name of the Contact"
            Address.ToolTip = "Please enter the Address of the Contact"
            Phone.ToolTip = "Please enter the Phone Number of the Contact"
            City.ToolTip = "Please enter the City of the Contact"
            EMail.ToolTip = "Please enter the E-Mail of the Contact"
            State.ToolTip = "Please enter the State or Province of the Contact"
            Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
            IncidentButton.ToolTip = "Current page - Request"
            SearchButton.ToolTip = "Click here to Search for Requests"
            SummaryLabel.ToolTip = "Please enter a Request Summary"
            ' This replaces the ContactInformation text assigned a few lines above, so this
            ' wording is the one that is shown.
            ContactInformation.ToolTip = "Please enter the information about the person requesting this Request"
            ResolutionLabel1.ToolTip = "Information about what resolved the Request"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the Request"
            Categorizationlabel.ToolTip = "Information about how the Request has been Categorized"
            IncidentDescriptionLabel.ToolTip = "Information describing this Request"
            Priority.ToolTip = "Please select a Priority"
            CompanyDropDownList.ToolTip = "Please select a Company for this Request"
            AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"
        End If

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' Any error from here on jumps to ErrorCatch, which tells the user the Request was not
        ' saved. If SaveDirtyData fails, the redirect is skipped and the user stays on this
        ' page.
        On Error GoTo ErrorCatch
        ' Removing the flag before adding it again leaves exactly one "JustLoggedIn" entry holding
        ' the string "True" when the search page loads.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        'Update any data that is marked dirty
        SaveDirtyData()
        ' Response.Redirect ends the request by throwing ThreadAbortException, and On Error routes
        ' that exception to ErrorCatch just like a real failure.
        Response.Redirect("ServiceRequestSearch.aspx")

        ' This keeps the normal path from running into the error handler if the code ever
        ' continues past the redirect.
        Exit Sub
ErrorCatch:
        ' Filtering out the thread abort means the alert appears only when saving or the redirect
        ' truly failed, not on every successful navigation.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ClientScript.RegisterStartupScript(Me.GetType(), "SaveError", "alert('The Request could not be saved. Please try again.');", True)
        End If
    End Sub
End Class
