' Sets the page's captions and link texts from language-specific strings held in application
' state, and handles logout, navigation and grid paging. Every caption is looked up by the session
' language, a space and an English phrase. Navigation handlers call SaveDirtyData before
' redirecting, and paging stores the new page index in session before calling BindData. Every
' member except Translate runs under an error trap that, when Session("Tracing") is "False", jumps
' to the end and swallows any error.
Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' For example, with Session("Language") set to "French" the search button reads the entry
    ''' "French Search". One phrase can feed several controls, as "Search Criteria" does for two
    ''' labels here.
    ''' </summary>
    Private Sub Translate()
        AssociationLabel.Text = Application(Session("Language") & " Change Associations")

        CurrentAssocationsLabel.Text = Application(Session("Language") & " Current Associations")

        SearchButton.Text = Application(Session("Language") & " Search")

        ChangeButton.Text = Application(Session("Language") & " Change")

        ImpactedAreasButton.Text = Application(Session("Language") & " Impacted Areas")


        TasksButton.Text = Application(Session("Language") & " Tasks")
        ApprovalsButton.Text = Application(Session("Language") & " Approvals")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        WorkLog.Text = Application(Session("Language") & " Worklogs")
        Finances.Text = Application(Session("Language") & " Finances")

        AssociationSummaryLabel.Text = Application(Session("Language") & " Details")
        AssociationTypeLabel.Text = Application(Session("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application(Session("Language") & " Associated To")

        Label4.Text = Application(Session("Language") & " ID")
        Label1.Text = Application(Session("Language") & " Item Description")
        StatusLabel.Text = Application(Session("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application(Session("Language") & " Description")

        Label2.Text = Application(Session("Language") & " Association Summary")

        SearchCriteriatitleLabel.Text = Application(Session("Language") & " Search Criteria")

        ModuleLabel.Text = Application(Session("Language") & " Module")
        SearchCriteriaLabel.Text = Application(Session("Language") & " Search Criteria")
        Label3.Text = Application(Session("Language") & " Select Criteria")

        AddAssociation.Text = Application(Session("Language") & " Add Association")

        ClearAssociation.Text = Application(Session("Language") & " Clear")

        DeleteAssociation.Text = Application(Session("Language") & " Delete Association")

        SaveCriteria.Text = Application(Session("Language") & " Save Criteria")

        GlobalCriteria.Text = Application(Session("Language") & " Global Criteria")


        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")

        Search.Text = Application(Session("Language") & " Search")

        MainConsole.Text = Application(Session("Language") & " Main Console")
        ChangeConsole.Text = Application(Session("Language") & " Change Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        MyChangeRequests.Text = Application(Session("Language") & " My Change Requests")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        NewChangeRequest.Text = Application(Session("Language") & " New Change Request")

        Logout.Text = Application(Session("Language") & " Logout")

        Yes.Text = Application(Session("Language") & " Yes")
        No.Text = Application(Session("Language") & " No")
        Attributes.Text = Application(Session("Language") & " Request Fields")

    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' With tracing set to anything but "False" the trap is not installed, so errors reach the
        ' runtime instead of being skipped.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' The session is abandoned before the redirect, so the login page does not see this
        ' session's values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err_Renamed:
    End Sub

    Public Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' The business object is created late-bound by its ProgID, so the GetServerTime call is
        ' resolved at run time.
        Dim bizObject As Object = CreateObject("EasyAccess.biz")

        Dim retdate As Date
        retdate = bizObject.GetServerTime
        bizObject = Nothing
        Return retdate
Err_Renamed:
        ' If creating or calling the object fails under the trap, retdate was never assigned and
        ' the default Date value is returned.
        Return retdate
    End Function
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' Pending changes are saved first, because the redirect ends this page's processing.
        Me.SaveDirtyData()
        ' The destination comes from session state, so it is whichever console page was stored
        ' there earlier.
        Response.Redirect(CStr(Session("ConsolePage")))
Err_Renamed:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Me.SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
Err_Renamed:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' The new index must be set before BindData, or the grid would rebind on the old page.
        Me.DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The index is also kept in session state, replacing any earlier value, so it outlives
        ' this request.
        Session.Remove("ChangeAssociationsPageIndex") 'TT#1995
        Session.Add("ChangeAssociationsPageIndex", Me.DataGrid1.CurrentPageIndex) 'TT#1995
        Me.BindData()
Err_Renamed:
    End Sub
End Class
