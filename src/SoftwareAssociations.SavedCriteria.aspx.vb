Option Strict Off

Imports System.Diagnostics.FileVersionInfo
Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Security.Cryptography
Imports ADODB

Partial Public Class SoftwareAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the typed search criteria for the selected module, either under the signed-in login or
    ''' under "Global". It first checks that the text is non-blank, valid and not already stored,
    ''' then reloads the PreSavedCriteria list and returns the delete buttons to their first step.
    ''' Each failure writes a VBScript MsgBox block into ErrorMessage and returns without saving.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        ' When Tracing holds any value other than "False", no handler is set, so a runtime error
        ' leaves this method instead of being shown as a MsgBox.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim EAObjectResults, AgentID, SearchCriteriaText, EAModuleText, WhereClause As String
        Dim Criteria, EAObject As Object
        Dim rsCheckCriteria As ADODB.Recordset

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' The message text is looked up in Application state by the session language, a space
            ' and the English text, so a missing translation gives an empty box.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        ElseIf Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Else
            AgentID = Session("LoginID")


            If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then
                ' Appending " and 1=2" makes the condition false for every row, so the clause can
                ' be checked without matching any data.
                WhereClause = SearchCriteria.Text & " and 1=2"
                EAModuleText = EAModule.SelectedItem.Text
                ' Only the validity check uses these remapped names. The duplicate lookup and the
                ' save below still use the list text as shown.
                If EAModule.SelectedItem.Text = "Worklog" Then
                    EAModuleText = "IncidentWorklog"
                End If
                If EAModule.SelectedItem.Text = "TaskWorklog" Then
                    EAModuleText = "TaskWorkLog"

                End If

                EAObject = CreateObject("EasyAccess.biz")
                ' OrElse stops before CheckCriteria when IsPlainCriteria returns False, so the
                ' business object is only asked about text that passed the local test.
                If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not EAObject.CheckCriteria(EAModuleText, WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please use valid SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If


            rsCheckCriteria = New ADODB.Recordset
            EAObject = CreateObject("EasyAccess.biz")
            ' Single quotes in the login and criteria are doubled so each fits inside a SQL string
            ' literal: a criterion Name = 'Bob' is searched for as Criteria = 'Name = ''Bob'''.
            ' Any row with the same module and text, for this login or for Global, counts as a
            ' duplicate.
            rsCheckCriteria = EAObject.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and  EAModule = '" & EAModule.SelectedItem.Text & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCheckCriteria.EOF Then
                rsCheckCriteria.Close()
                EAObject = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This search criteria has already been saved for this Module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            rsCheckCriteria.Close()
            EAObject = Nothing


            ' The text goes to SaveSearchCriteria with its quotes already doubled.
            SearchCriteriaText = Replace(SearchCriteria.Text, "'", "''")
            Criteria = VB.CreateObject("EasyAccess.biz")
            ' A checked GlobalCriteria stores the row with AgentID "Global", which every lookup
            ' here includes alongside the current login.
            If Not GlobalCriteria.Checked Then
                EAObjectResults = Criteria.SaveSearchCriteria(AgentID, SearchCriteriaText, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                EAObjectResults = Criteria.SaveSearchCriteria("Global", SearchCriteriaText, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            Criteria = Nothing


            EAObject = VB.CreateObject("EasyAccess.biz")
            ' Reloads every Global or own criterion for the module, ordered by text, so the new
            ' entry appears in the list.
            rsCheckCriteria = EAObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & EAModule.SelectedItem.Text & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            PreSavedCriteria.Items.Clear()
            ' The leading blank item gives the list a "nothing chosen" entry. The delete and
            ' search handlers treat blank text as no selection.
            PreSavedCriteria.Items.Add(" ")
            If Not rsCheckCriteria.EOF Then
                ' MoveFirst is called only when rows exist, since moving on an empty recordset
                ' raises an error.
                rsCheckCriteria.MoveFirst()
            End If

            Do While rsCheckCriteria.EOF = False
                ' Rows with a null Criteria are skipped. Each item shows the text and carries
                ' CriteriaID as its value, which DeleteCriteriaYes_Click reads back.
                If Not IsDBNull(rsCheckCriteria.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(rsCheckCriteria.Fields("Criteria").Value, rsCheckCriteria.Fields("CriteriaID").Value))
                End If
                rsCheckCriteria.MoveNext()
            Loop

            rsCheckCriteria.Close()
            EAObject = Nothing

            ' Resets the two-step delete: the main button is live again and the Yes/No
            ' confirmation buttons are off.
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaYes.Enabled = False
            DeleteCriteriaNo.Enabled = False
        End If

        Exit Sub
ErrorHandler:
        ' Err.Description is placed inside a VBScript string literal, so its double quotes are
        ' doubled and CR/LF become spaces. A raw quote would end the literal, and a line break
        ' would split the MsgBox statement.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
        Exit Sub
    End Sub


    ''' <summary>
    ''' First step of deleting a saved criterion. After checking that a module and a non-blank
    ''' criterion are chosen, it disables itself, changes its caption to the localized "Are you
    ''' sure?" and enables Yes and No. The actual delete is left to DeleteCriteriaYes_Click.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        ElseIf Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Search Criteria to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Else

            DeletePreSavedCriteria.Enabled = False
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
            DeleteCriteriaYes.Enabled = True
            DeleteCriteriaNo.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Second step of the delete. If the list has no real selection, it only restores the
    ''' first-step buttons. Otherwise it removes the chosen row and rebuilds the list the same way
    ''' SaveCriteria_Click does.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim CriteriaID As Long
        Dim AgentID, EAObjectResults As String
        Dim EAObject, EAObject1 As Object
        Dim rsCheckCriteria As ADODB.Recordset

        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False

        Else
            rsCheckCriteria = New ADODB.Recordset
            ' The list item value is the CriteriaID. Converting it to Long raises an error for a
            ' non-numeric value, which the handler below reports.
            CriteriaID = PreSavedCriteria.SelectedItem.Value
            AgentID = Session("LoginID")


            EAObject1 = VB.CreateObject("EasyAccess.biz")
            ' The delete condition requires the ID, the trimmed text, the module and the owner
            ' (this login or Global) to match together. A list entry whose text no longer matches
            ' its ID removes nothing.
            EAObjectResults = EAObject1.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And CriteriaID = " & CriteriaID & " And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EAObject1 = Nothing


            EAObject = VB.CreateObject("EasyAccess.biz")
            rsCheckCriteria = EAObject.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & EAModule.SelectedItem.Text & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            PreSavedCriteria.Items.Clear()
            PreSavedCriteria.Items.Add(" ")
            If Not rsCheckCriteria.EOF Then
                rsCheckCriteria.MoveFirst()
            End If

            Do While rsCheckCriteria.EOF = False
                If Not IsDBNull(rsCheckCriteria.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(rsCheckCriteria.Fields("Criteria").Value, rsCheckCriteria.Fields("CriteriaID").Value))
                End If
                rsCheckCriteria.MoveNext()
            Loop

            rsCheckCriteria.Close()
            EAObject = Nothing

            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
        End If
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
        ' Besides reporting the error, the handler returns the buttons to the first step so the
        ' page is not left in the confirmation state.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
    End Sub

    ''' <summary>
    ''' Cancels the delete by restoring the first-step button state; nothing is removed.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

    End Sub

End Class
