' Sets the captions of this page's buttons, links and labels in the session's language, and
' handles the page's navigation and paging events. Translated phrases are read from Application
' state, keyed by the language stored in the session. Most navigation handlers call SaveDirtyData
' before redirecting to another page. When the session's "Tracing" value is "False", errors in
' these handlers are routed to a label just before the method's end, and nothing further happens;
' otherwise they propagate. The grid's page index is also kept in the session.
Imports System.Web.UI.WebControls

Partial Public Class SoftwareAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption is looked up in Application state under the key "&lt;language&gt;
    ''' &lt;phrase&gt;". For example, a session Language of "English" reads "English Search" for the
    ''' search buttons. A missing key yields Nothing for that caption.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Software.Text = Application.Item(Session.Item("Language") & " Software")
        Components.Text = Application.Item(Session.Item("Language") & " Licenses")
        Attributes.Text = Application.Item(Session.Item("Language") & " Attributes")
        Finances.Text = Application.Item(Session.Item("Language") & " Finances")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Audit.Text = Application.Item(Session.Item("Language") & " Audit")
        Schedule.Text = Application.Item(Session.Item("Language") & " Schedule")
        AssociationLabel.Text = Application.Item(Session.Item("Language") & " Software Association")
        Schedule.Text = Application.Item(Session.Item("Language") & " Schedule")
        CurrentAssocationsLabel.Text = Application.Item(Session.Item("Language") & " Current Associations")
        AssociationSummaryLabel.Text = Application.Item(Session.Item("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session.Item("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session.Item("Language") & " Associated To")
        ClearAssociation.Text = Application.Item(Session.Item("Language") & " Clear")
        Label4.Text = Application.Item(Session.Item("Language") & " ID")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        Label1.Text = Application.Item(Session.Item("Language") & " Item Description")
        PrimaryDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Description")
        ' This replaces the " Details" text assigned to the same label earlier, so the label ends
        ' up showing the " Association Summary" phrase.
        AssociationSummaryLabel.Text = Application.Item(Session.Item("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        ModuleLabel.Text = Application.Item(Session.Item("Language") & " Module")
        SearchCriteriaLabel.Text = Application.Item(Session.Item("Language") & " Search Criteria")
        Label3.Text = Application.Item(Session.Item("Language") & " Select Criteria")
        Search.Text = Application.Item(Session.Item("Language") & " Search")
        AddAssociation.Text = Application.Item(Session.Item("Language") & " Add Association")
        DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
        SaveCriteria.Text = Application.Item(Session.Item("Language") & " Save Criteria")
        GlobalCriteria.Text = Application.Item(Session.Item("Language") & " Global Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session.Item("Language") & " Delete Criteria")
        DeleteCriteriaYes.Text = Application.Item(Session.Item("Language") & " Yes")
        DeleteCriteriaNo.Text = Application.Item(Session.Item("Language") & " No")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        SoftwareConsole.Text = Application.Item(Session.Item("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        CreateNewSoftware.Text = Application.Item(Session.Item("Language") & " Create New Software")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        CreateNewAssociation.Text = Application.Item(Session.Item("Language") & " Create New Association")
    End Sub

    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' The handler is enabled only when Tracing is exactly "False", so with tracing on an error
        ' surfaces instead of silently ending the method.
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        ' The session is abandoned before the redirect so that Login.aspx is reached without this
        ' user's session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
errorHandler:
    End Sub

    Function GetServerTime() As Date
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        Dim MyBaseObject As Object
        ' The component is created and called late-bound by its ProgID. If the object cannot be
        ' created or the call fails, control goes to errorHandler only when error trapping was
        ' enabled above.
        MyBaseObject = CreateObject("EasyAccess.biz")
        GetServerTime = MyBaseObject.GetServerTime
        ' Releases this method's reference to the component once the time has been read.
        MyBaseObject = Nothing
' The normal path exits here so that it does not run into the fallback assignment below.
Exit_Handler:
        Exit Function
' When an error occurs, the function returns this web server's time rather than the default
' Date value.
errorHandler:
        GetServerTime = Now
        Resume Exit_Handler
    End Function

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        ' SaveDirtyData runs before the redirect because Response.Redirect ends the current
        ' response, and no code after it in this request would run.
        SaveDirtyData()
        ' The destination is read from the session rather than fixed, so different sessions can
        ' return to different console pages.
        Response.Redirect(Session.Item("ConsolePage"))
errorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        ' Like the other navigation handlers, this one saves first and then leaves the page.
        SaveDirtyData()
        Response.Redirect("SoftwareSearch.aspx")
errorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        SaveDirtyData()
        Response.Redirect("SoftwareAttachments.aspx")
errorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        SaveDirtyData()
        Response.Redirect("SoftwareAudit.aspx")
errorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo errorHandler
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
errorHandler:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'set CurrentPageIndex to the page the user clicked.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        'rebind the data source to the DataGrid control to refresh the display
        Session.Remove("SoftwareAssociationsPageIndex")
        ' The chosen page index is kept under this session key, so it outlives the current request
        ' and other code can read it back.
        Session.Add("SoftwareAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        ' BindData is called after CurrentPageIndex is set, so the grid is rebound with the newly
        ' chosen page.
        BindData()
    End Sub

End Class
