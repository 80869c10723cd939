' The partial page class sets its captions from translated text held in application state, pages
' the phase grid, and handles clicks on a phase name in that grid. Paging and row selection both
' store their state in session: the page index before the grid is rebound, and the highlighted row
' and record lock ID before the page redirects to itself.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Public Class ProjectPhases
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each key is the session's Language value, a space and an English phrase, so language
    ''' "English" looks up "English Save"; a missing key returns Nothing and the control shows no
    ''' caption.
    ''' </summary>
    Private Sub Translate()
        '  == Main Header
        ProjectLabel.Text = Application.Item(Session.Item("Language") & " Project Phases")
        Label22.Text = Application.Item(Session.Item("Language") & " Description")

        SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        ' Control names do not match the captions they receive (Asset shows Project, Inventory
        ' shows Phases), so change captions by key rather than by control name.
        Asset.Text = Application.Item(Session.Item("Language") & " Project")
        Components.Text = Application.Item(Session.Item("Language") & " Resources")
        Inventory.Text = Application.Item(Session.Item("Language") & " Phases")
        Financing.Text = Application.Item(Session.Item("Language") & " Items")
        Attachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Dependencies.Text = Application.Item(Session.Item("Language") & " Dependencies")
        Worklog.Text = Application.Item(Session.Item("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session.Item("Language") & " Tracking")
        Label21.Text = Application.Item(Session.Item("Language") & " Phase Dates")

        '  == Data Fields 
        DBIDLabel.Text = Application.Item(Session.Item("Language") & " DBID")
        Label9.Text = Application.Item(Session.Item("Language") & " Phase Name")
        Label1.Text = Application.Item(Session.Item("Language") & " Description")
        Label8.Text = Application.Item(Session.Item("Language") & " Sequence")
        Label7.Text = Application.Item(Session.Item("Language") & " Duration in Hours")
        Label6.Text = Application.Item(Session.Item("Language") & " Proposed Start Date")
        Label5.Text = Application.Item(Session.Item("Language") & " Actual Start Date")
        Label4.Text = Application.Item(Session.Item("Language") & " Proposed End Date")
        Label3.Text = Application.Item(Session.Item("Language") & " Actual End Date")
        Label2.Text = Application.Item(Session.Item("Language") & " Deadline")

        Label20.Text = Application.Item(Session.Item("Language") & " Phase Costs")
        Label10.Text = Application.Item(Session.Item("Language") & " Projected Costs")
        Label12.Text = Application.Item(Session.Item("Language") & " Actual Cost")
        Label11.Text = Application.Item(Session.Item("Language") & " Current Cost")
        Label13.Text = Application.Item(Session.Item("Language") & " Percentage Complete")

        Label19.Text = Application.Item(Session.Item("Language") & " Categorization")
        Label14.Text = Application.Item(Session.Item("Language") & " Tier 1")
        Label16.Text = Application.Item(Session.Item("Language") & " Tier 2")
        Label17.Text = Application.Item(Session.Item("Language") & " Tier 3")
        Label18.Text = Application.Item(Session.Item("Language") & " Tier 4")
        Label15.Text = Application.Item(Session.Item("Language") & " Project CategorizationID")

        Save.Text = Application.Item(Session.Item("Language") & " Save")
        Clear.Text = Application.Item(Session.Item("Language") & " Clear")
        Delete.Text = Application.Item(Session.Item("Language") & " Delete")
        Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        No.Text = Application.Item(Session.Item("Language") & " No")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session.Item("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")

        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Projects")
    End Sub

    Private Sub LoadToolTips()
        If Session.Item("Language") = "English" Then
        End If
    End Sub

#Region " Paging Sort Search "

    ''' <summary>
    ''' The grid's page index is set before BindData so that the rebind shows the chosen page;
    ''' clicking the third page link gives NewPageIndex 2.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Remove then Add replaces any earlier value, so the session holds only the latest page
        ' index under this key.
        Session.Remove("ProjectPhasePageIndex")
        Session.Add("ProjectPhasePageIndex", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub

#End Region

    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        ' The handler is installed only when Tracing is exactly "False"; for any other value,
        ' errors propagate as normal exceptions.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo errorHandler
        End If

        Dim id As String

        ' Other command names fall through to the end and change nothing.
        If e.CommandName = "PhaseName_Click" Then
            ' DataKeys is indexed by the row's position on the current page and yields that row's
            ' key, which becomes the phase ID.
            id = CStr(DataGrid1.DataKeys.Item(e.Item.ItemIndex))
            Session.Remove("HighlightedProjectPhaseID")
            ' The highlight stores the row position within the page, while the record lock below
            ' stores the phase ID itself.
            Session.Add("HighlightedProjectPhaseID", e.Item.ItemIndex)
            Session.Remove("RecordLockProjectPhaseID")
            Session.Add("RecordLockProjectPhaseID", id)

            ' The redirect starts a new request for this same page, so only the session values set
            ' above carry the selection forward.
            Response.Redirect("ProjectPhases.aspx")
        End If

' Normal flow also reaches this label, and errors routed here are dropped without any message or
' recovery.
errorHandler:

    End Sub


End Class
