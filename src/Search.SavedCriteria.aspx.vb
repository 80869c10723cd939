Imports System.Web.UI

Partial Public Class Search
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Incident product, version, platform and database values held in session are copied into the
    ''' four KBSearchTier keys. KBIncidentSearch is then set to "True" before the move to the
    ''' knowledge base search page.
    ''' </summary>
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        'make sure that the incident.aspx page requests the session variables from this page when it is setting up values for the
        'kbincidentsearch.aspx page

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        'first store some information about the incident in session variables that will be passed to the knowledgebase search page

        Session.Remove("KBSearchTier1")
        ' Each tier key is removed first, so a missing source value leaves the tier absent instead
        ' of keeping a value from an earlier visit.
        If IsNothing(Session("IncidentProduct")) = False Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If

        Session.Remove("KBSearchTier2")
        If IsNothing(Session("IncidentVersion")) = False Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If

        Session.Remove("KBSearchTier3")
        If IsNothing(Session("IncidentPlatform")) = False Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If

        Session.Remove("KBSearchTier4")
        If IsNothing(Session("IncidentDatabase")) = False Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        ' The redirect comes last, after every session key is in place.
        Response.Redirect("KnowledgebaseSearch.aspx")

PROC_ERR:

    End Sub

    ''' <summary>
    ''' Deleting takes two steps. This handler only disables itself, relabels itself as a question
    ''' and enables Yes and No; Yes_Click deletes and No_Click restores the buttons.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click

        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = "Are you sure"
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim objAdvancedSearchCriteria As Object


        ' Blank criteria save nothing. Text that IsPlainCriteria rejects stops with the same
        ' message QuickSearch_Click uses.
        If IsNothing(AdvancedSearchCriteria) = True Or Trim(AdvancedSearchCriteria.Text) = "" Then
            Exit Sub
        End If
        If Not IsPlainCriteria(AdvancedSearchCriteria.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim lintReturn As String
        Dim lstrLoginID As String
        lstrLoginID = Session("LoginID")
        Dim lstrAdvancedSearchCriteria As String

        'Convert any single quotes in the advanced search to double single quotes
        lstrAdvancedSearchCriteria = Replace(AdvancedSearchCriteria.Text, "'", "''")

        Dim objPreSavedSearchRecordset As New ADODB.Recordset
        Dim objBiz As Object
        Dim objEasyBiz As Object

        objBiz = CreateObject("BizClass.NET")

        ' The criteria is saved with "Global" as the first argument and "Incident" as the module,
        ' along with the caller's login type, login ID and session ID.
        lintReturn = objBiz.SaveSearchCriteria("Global", lstrAdvancedSearchCriteria, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

        objBiz = Nothing
        objEasyBiz = CreateObject("EasyAccess.biz")
        ' The dropdown is reloaded from SearchCriteria rows owned by Global or by this login in
        ' the Incident module, at most 999 of them, sorted by text, so the new entry shows at
        ' once.
        objPreSavedSearchRecordset = objEasyBiz.EAGet("SearchCriteria", "Criteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = 'Incident'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        ' A blank first item keeps the list from preselecting a saved criteria.
        PreSavedCriteria.Items.Add(" ")

        ' MoveFirst runs only on a non-empty recordset, and null Criteria values are skipped
        ' inside the loop.
        If objPreSavedSearchRecordset.EOF <> True Then
            objPreSavedSearchRecordset.MoveFirst()
        End If


        Do While objPreSavedSearchRecordset.EOF <> True

            If IsDBNull(objPreSavedSearchRecordset.Fields.Item("Criteria").Value) <> True Then

                PreSavedCriteria.Items.Add(objPreSavedSearchRecordset.Fields.Item("Criteria").Value)

            End If

            objPreSavedSearchRecordset.MoveNext()

        Loop

        objPreSavedSearchRecordset.Close()
        objEasyBiz = Nothing

        ' Saving also ends any pending delete confirmation by restoring the delete button and
        ' disabling Yes and No.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Criteria"
        Yes.Enabled = False
        No.Enabled = False

        BindData()

PROC_ERR:

    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim lstrLoginID As String
        Dim lintPrimaryKey As Long
        Dim lintReturn As Long
        Dim lstrDeletePreSavedCriteriaConfirm As String

        Dim objPreSavedSearchRecordset As New ADODB.Recordset
        Dim objBiz As Object
        Dim objEasyBiz As Object

        ' With no selection, or a blank one, nothing is deleted and the buttons return to their
        ' normal state.
        If IsNothing(PreSavedCriteria.SelectedItem) = True OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = "Delete Criteria"
            Yes.Enabled = False
            No.Enabled = False
            Exit Sub
        End If

        lintPrimaryKey = 1
        lstrLoginID = Session("LoginID")

        objBiz = CreateObject("BizClass.NET")

        ' Rows match on module Incident, on AgentID equal to the login or Global, and on the
        ' trimmed, quote-doubled text of the selected item. The filter therefore covers a Global
        ' entry with that text as well as the login's own.
        lstrDeletePreSavedCriteriaConfirm = objBiz.EADelete("SearchCriteria", "(AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' or AgentID = 'Global') And EAModule = 'Incident' and Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        objBiz = Nothing

        objEasyBiz = CreateObject("EasyAccess.biz")
        ' The list is rebuilt with the same query and blank first item as in SaveCriteria_Click.
        objPreSavedSearchRecordset = objEasyBiz.EAGet("SearchCriteria", "Criteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = 'Incident'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")

        If objPreSavedSearchRecordset.EOF <> True Then
            objPreSavedSearchRecordset.MoveFirst()
        End If


        Do While objPreSavedSearchRecordset.EOF <> True

            If IsDBNull(objPreSavedSearchRecordset.Fields.Item("Criteria").Value) <> True Then

                PreSavedCriteria.Items.Add(objPreSavedSearchRecordset.Fields.Item("Criteria").Value)

            End If

            objPreSavedSearchRecordset.MoveNext()

        Loop

        objPreSavedSearchRecordset.Close()
        objEasyBiz = Nothing

        ' Confirmation ends by restoring the delete button and disabling Yes and No.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Criteria"
        Yes.Enabled = False
        No.Enabled = False

' PROC_ERR is empty, so when tracing is "False" a failed delete or reload ends silently, with the
' buttons left as they were.
PROC_ERR:

    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        ' Cancelling only restores the buttons, and the selected criteria stays as it is.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = "Delete Criteria"
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Each navigation handler here only redirects. When tracing is "False", an error goes to
        ' the empty PROC_ERR label and the click does nothing further.
        Response.Redirect("QuickTicket.aspx")

PROC_ERR:

    End Sub

    Private Sub IncidentAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentAssociations.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Response.Redirect("IncidentAssociations.aspx")

PROC_ERR:

    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Response.Redirect("IncidentConsole.aspx")

PROC_ERR:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Response.Redirect("Search.aspx")

PROC_ERR:

    End Sub

    Private Sub ImpactedAreasButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreasButton.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Response.Redirect("IncidentImpactedAreas.aspx")

PROC_ERR:

    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Response.Redirect("IncidentResolution.aspx")

PROC_ERR:

    End Sub

End Class
