Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.XML.Serialization
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class AssetAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the typed search criteria for the chosen module, under either the caller's login or
    ''' "Global", then reloads the saved-criteria list and resets the delete buttons. The steps run
    ''' in a fixed order: field checks, validity check, duplicate check, save, then reload. Any
    ''' check that fails ends the handler before anything is saved.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        If Session("Tracing") = "False" Then
            ' When Tracing is "False", a runtime error jumps to RDData_Exit and the handler ends
            ' with no message. Otherwise errors are raised as usual.
            On Error GoTo RDData_Exit
        End If

        Dim Caller As String

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ' Each failed check writes a VBScript MsgBox block into ErrorMessage and leaves. The
            ' prompt text comes from the Application item for the session language.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        If Trim(SearchCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        Caller = Session("LoginID")

        Dim OK As String
        Dim TempCriteria As String
        Dim TempModule As String
        Dim TempSearchCriteria As String

        Dim rs As Recordset
        Dim myBiz As Object

        'only do validity check if criteria is entered
        If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then
            ' An always-false " and 1=2" term is appended only to the copy that is checked. The
            ' text that is saved does not carry it.
            TempSearchCriteria = SearchCriteria.Text & " and 1=2"
            TempModule = EAModule.SelectedItem.Text
            ' Two list names are swapped for other module names for the check only. For example,
            ' "Worklog" is checked as "IncidentWorklog". The duplicate check, the save and the
            ' reload still use the list text.
            If EAModule.SelectedItem.Text = "Worklog" Then
                TempModule = "IncidentWorklog"
            End If
            If EAModule.SelectedItem.Text = "TaskWorklog" Then
                TempModule = "TaskWorkLog"
            End If
            myBiz = CreateObject("EasyAccess.biz")
            ' OrElse means CheckCriteria is not called once IsPlainCriteria has rejected the text.
            ' CBool turns the late-bound result into a Boolean.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not CBool(myBiz.CheckCriteria(TempModule, TempSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please use valid SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
                Exit Sub
            End If
        End If

        ' Checking to see if the criteria is unique

        rs = New Recordset
        myBiz = CreateObject("EasyAccess.biz")
        ' Looks for the exact criteria text among Global rows and the caller's own rows for this
        ' module, with single quotes doubled in each value. One row is enough to show a duplicate,
        ' so the limit is 1.
        rs = myBiz.EAGet("SearchCriteria", _
                                        "CriteriaID", _
   "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and " & _
   " EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Replace(SearchCriteria.Text, "'", "''") & "'" _
   , 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' On a match the recordset is closed and the handler ends, so the same text is not saved
        ' again for this module.
        If rs.EOF = False Then 'then the record alreadt exist
            rs.Close()
            myBiz = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This Search Criteria has already been saved for this Module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If
        rs.Close()
        myBiz = Nothing


        ' Single quotes are doubled before the text goes to SaveSearchCriteria. For example,
        ' O'Neil becomes O''Neil.
        TempCriteria = Replace(SearchCriteria.Text, "'", "''")

        Dim objComp
        objComp = CreateObject("EasyAccess.biz", "")
        ' Unchecked, the criteria is saved under the caller's LoginID. Checked, it is saved under
        ' "Global", which every login's list query includes.
        If GlobalCriteria.Checked = False Then
            OK = objComp.SaveSearchCriteria(Caller, TempCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            OK = objComp.SaveSearchCriteria("Global", TempCriteria, EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        objComp = Nothing

        myBiz = CreateObject("EasyAccess.biz", "")
        ' Reloads up to 999 Global and own criteria for this module, sorted by text, so the new
        ' entry shows in the list.
        rs = myBiz.EAGet("SearchCriteria", _
                "Criteria, CriteriaID", _
                "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", _
                999, "Criteria Asc", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The list is rebuilt from scratch with a leading blank entry. The delete and search
        ' handlers treat that entry as no selection.
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If Not (rs.EOF) Then
            rs.MoveFirst()
        End If
        While Not (rs.EOF)
            ' Rows with a null Criteria are skipped. Each item shows the criteria text and carries
            ' CriteriaID as its value, which DeleteCriteriaYes_Click reads.
            If Not IsDBNull(rs.Fields("Criteria").Value) Then
                PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
            End If
            rs.MoveNext()
        End While
        rs.Close()
        myBiz = Nothing

        ' Puts the two-step delete controls back at their first step, so no confirmation stays
        ' pending after a save.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

' Reached both by falling through and by a trapped error.
RDData_Exit:
        Exit Sub

    End Sub

    ''' <summary>
    ''' First step of a two-step delete. Once a module and a saved criteria are chosen, this button
    ''' is disabled and relabelled as a question, and Yes/No are enabled. No data changes here.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click

        If Trim(EAModule.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        ' The blank first item counts as no choice.
        If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Search Criteria to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
            Exit Sub
        End If

        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True

    End Sub

    ''' <summary>
    ''' Second step of the delete. It removes the selected criteria, rebuilds the list the same way
    ''' SaveCriteria_Click does, and returns the buttons to the first step.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RDData_Exit
        End If

        Dim Caller As String
        Dim OK As String
        Dim criteriaid As Long

        Dim rs As Recordset


        rs = New Recordset

        ' With no selection or the blank entry chosen, the controls go back to the first step and
        ' nothing is deleted.
        If IsNothing(PreSavedCriteria.SelectedItem) = True OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
            Exit Sub
        End If
        ' The item value is the CriteriaID set when the list was filled. It is converted to Long
        ' here, and a non-numeric value raises an error.
        criteriaid = PreSavedCriteria.SelectedItem.Value
        Caller = Session("LoginID")

        Dim objComp
        Dim objComp2

        objComp = CreateObject("EasyAccess.biz", "")
        ' The filter requires AgentID to equal the caller's own LoginID, along with the ID, module
        ' and trimmed text. A row saved under "Global" therefore does not match it.
        OK = objComp.EADelete("SearchCriteria", _
                              "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' And CriteriaID = " & criteriaid & " And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "' And Criteria = '" & Trim(Replace(PreSavedCriteria.SelectedItem.Text, "'", "''")) & "'", _
                             Session("LoginType"), _
                             Session("LoginID"), _
                             Session.SessionID _
                             )
        objComp = Nothing

        objComp2 = CreateObject("EasyAccess.biz", "")
        rs = objComp2.EAGet("SearchCriteria", _
                                "Criteria, CriteriaID", _
                                "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'", _
                                999, "Criteria Asc", _
                                Session("LoginType"), Session("LoginID"), Session.SessionID)


        ' A leading blank entry is added again so the list starts with no criteria chosen.
        PreSavedCriteria.Items.Clear()
        PreSavedCriteria.Items.Add(" ")
        If rs.EOF = False Then
            rs.MoveFirst()
        End If
        While rs.EOF = False
            If IsDBNull(rs.Fields("Criteria").Value) = False Then
                PreSavedCriteria.Items.Add(New ListItem(rs.Fields("Criteria").Value, rs.Fields("CriteriaID").Value))
            End If
            rs.MoveNext()
        End While
        rs.Close()
        objComp2 = Nothing

        ' The delete button is relabelled and enabled, and Yes/No are disabled, so the next delete
        ' starts from the first step.
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False


RDData_Exit:
        Exit Sub

    End Sub


End Class
