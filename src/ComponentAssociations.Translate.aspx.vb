' Builds the parts of the component associations page that do not depend on the data being edited.
' Visible captions are localized from application-wide strings keyed by the session's language.
' Logout ends the session, and the navigation handlers call SaveDirtyData before redirecting. Grid
' paging records the chosen page in session and then calls BindData to redraw the grid. Several
' routines share one error pattern: errors raise normally when Session("Tracing") is "False", and
' are otherwise swallowed by the local handler.
Imports System.Data.SqlClient
Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each caption comes from an Application entry whose key is the session language, a space and
    ''' the English phrase, so a language of "French" reads "French Search". A key that does not
    ''' exist returns Nothing, which leaves that control's text empty.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Component.Text = Application.Item(Session("Language") & " Component")
        Asset.Text = Application.Item(Session("Language") & " Asset")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        AssociationLabel.Text = Application.Item(Session("Language") & " Associations")
        CurrentAssocationsLabel.Text = Application.Item(Session("Language") & " Current Associations")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        AssociationSummaryLabel.Text = Application.Item(Session("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session("Language") & " Associated To")
        ClearAssociation.Text = Application.Item(Session("Language") & " Clear")
        Label4.Text = Application.Item(Session("Language") & " ID")
        Label1.Text = Application.Item(Session("Language") & " Item Description")
        StatusLabel.Text = Application.Item(Session("Language") & " Status")
        PrimaryDescriptionLabel.Text = Application.Item(Session("Language") & " Description")
        Label2.Text = Application.Item(Session("Language") & " Association Summary")
        SearchCriteriatitleLabel.Text = Application.Item(Session("Language") & " Search Criteria")
        ModuleLabel.Text = Application.Item(Session("Language") & " Module")
        SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Search Criteria")
        Label3.Text = Application.Item(Session("Language") & " Select Criteria")
        Search.Text = Application.Item(Session("Language") & " Search")
        AddAssociation.Text = Application.Item(Session("Language") & " Add Association")
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        SaveCriteria.Text = Application.Item(Session("Language") & " Save Criteria")
        GlobalCriteria.Text = Application.Item(Session("Language") & " Global Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Text = Application.Item(Session("Language") & " No")
        DeleteCriteriaYes.Text = Application.Item(Session("Language") & " Yes")
        CreateNewComponent.Text = Application.Item(Session("Language") & " Create New Component")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session("Language") & " Logout")
    End Sub
    '------------------------------------------------------------------------
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' The handler is armed first. It is then disarmed when tracing is "False", so errors reach
        ' the caller in that mode and are silently dropped in every other mode.
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' The session is abandoned before the redirect, so Login.aspx starts with no language or
        ' console page carried over.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    '------------------------------------------------------------------------
    Public Function GetServerTime() As Date
        ' This follows the same tracing rule as Logout_Click. When an error is swallowed, the
        ' function returns the default Date value.
        On Error GoTo ErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' The object is created late-bound by its ProgID, so GetServerTime is resolved at run time
        ' and its result is converted to Date on return.
        Dim bizObject = CreateObject("EasyAccess.biz")
        GetServerTime = bizObject.GetServerTime
        ' The reference is released as soon as the value has been copied out.
        bizObject = Nothing
        Exit Function
ErrorHandler:
        Exit Function
    End Function
    '------------------------------------------------------------------------
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' SaveDirtyData runs before the redirect, because the redirect ends processing of this
        ' request.
        SaveDirtyData()
        Response.Redirect("Component.aspx")
    End Sub
    '------------------------------------------------------------------------
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        SaveDirtyData()
        ' The destination is whatever page the session holds under ConsolePage, converted to a
        ' string.
        Response.Redirect(CStr(Session("ConsolePage")))
    End Sub
    '------------------------------------------------------------------------
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    '------------------------------------------------------------------------
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' NewPageIndex is zero-based, so clicking the third page link sets the index to 2.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ComponentAssociationsPageIndex")
        ' The current index is stored under ComponentAssociationsPageIndex so the page position is
        ' kept in session between requests.
        Session.Add("ComponentAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        ' BindData is called after the index changes so that the grid renders the rows for the
        ' newly selected page.
        BindData()
    End Sub
    '---------------------------------------------------------------------------
End Class
