' Code-behind for the TaskAssociations page that sets its captions in the user's language, handles
' its navigation links, reads the server time and keeps the grid's page position. Captions come
' from Application entries keyed by Session("Language"). Session("Tracing") decides whether a
' handler swallows errors, and Session("ConsolePage") and Session("TaskAssociationsPageIndex")
' carry the console destination and the grid page across requests. Navigation handlers call
' SaveDirtyData before redirecting, and paging stores the new index before calling BindData.
Option Strict Off
Option Explicit On
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.ReportingServices.WebServer
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class TaskAssociations
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each caption is looked up by a key made of the language value, a space and an English
    ''' phrase; for example, language "French" reads the Application entry "French Search". If a key
    ''' has no entry, the lookup yields Nothing.
    ''' </summary>
    Private Sub Translate()

        AssociationLabel.Text = Application.Item(Session("Language") & " Task Associations")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Change.Text = Application.Item(Session("Language") & " Change")

        Task.Text = Application.Item(Session("Language") & " Task")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")

        CurrentAssocationsLabel.Text = Application.Item(Session("Language") & " Current Associations")
        AssociationSummaryLabel.Text = Application.Item(Session("Language") & " Details")
        AssociationTypeLabel.Text = Application.Item(Session("Language") & " Association Type")
        IsAssociatedToLabel.Text = Application.Item(Session("Language") & " Associated To")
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
        ClearAssociation.Text = Application.Item(Session("Language") & " Clear")
        DeleteAssociation.Text = Application.Item(Session("Language") & " Delete Association")
        SaveCriteria.Text = Application.Item(Session("Language") & " Save Criteria")
        GlobalCriteria.Text = Application.Item(Session("Language") & " Global Criteria")
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Text = Application.Item(Session("Language") & " Yes")
        DeleteCriteriaNo.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ChangeConsole.Text = Application.Item(Session("Language") & " Change Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Tasks")
        LinkButton1.Text = Application.Item(Session("Language") & " My Change Requests")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Errors are trapped only when Tracing holds the string "False". If Tracing is any other
        ' value or unset, the comparison is False, so errors are raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo Done
        End If
        ' The session is abandoned before the redirect so the login page starts with a new session
        ' rather than the old user's values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
Done:
    End Sub

    Public Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then
            On Error GoTo Done
        End If
        Dim objFunctions As Object
        Dim tmp As DateTime
        ' The object is created late-bound from its ProgID, which Option Strict Off permits. Its
        ' GetServerTime result is converted with CDate.
        objFunctions = CreateObject("EasyAccess.biz")
        tmp = CDate(objFunctions.GetServerTime())
        objFunctions = Nothing
        ' If creation, the call or the conversion fails while errors are trapped, control jumps to
        ' Done and the function returns the default DateTime (DateTime.MinValue).
        Return CDate(tmp)
Done:
    End Function


    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo Done
        End If
        ' SaveDirtyData must run before the redirect, because Response.Redirect ends processing of
        ' this request and nothing after it would execute.
        SaveDirtyData()
        Response.Redirect("Task.aspx")
Done:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Done
        End If
        SaveDirtyData()
        ' The destination is read from Session("ConsolePage") and cast to String, so the console
        ' page can differ between sessions.
        Response.Redirect(CType(Session.Item("ConsolePage"), String))
Done:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Done
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
Done:
    End Sub


    ''' <summary>
    ''' The grid's page index is zero-based, so clicking page 3 gives NewPageIndex 2. The index is
    ''' set on the grid before rebinding so BindData renders the chosen page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Remove followed by Add replaces any earlier stored index, so later requests can restore
        ' the page the user last viewed.
        Session.Remove("TaskAssociationsPageIndex")
        Session.Add("TaskAssociationsPageIndex", DataGrid1.CurrentPageIndex)
        BindData()
    End Sub


End Class
