Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web

Partial Public Class ComponentAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the typed search criteria for the selected module after three checks: a module is
    ''' chosen, the text is not blank, and the text passes validation. Text already stored for that
    ''' module is refused; otherwise it is saved, the saved-criteria list is rebuilt and the delete
    ''' buttons are reset. Unless Session("Tracing") is "False", errors are not routed to PROC_ERR
    ''' and reach the caller.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        'Saving searchCriteria if does not exists
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        'Declare Variables
        Dim strLoginID As String
        Dim strResult As String
        Dim strNewCriteria As String
        Dim objEA As Object
        Dim objEAHelper As Object
        Dim strSQLSyntax As String
        Dim recSearchCriteria As ADODB.Recordset
        Dim strTestSQL As String

        'Check EAModule value
        If Not Trim(Me.EAModule.SelectedItem.Text) <> "" Then
            ' The message is a VBScript MsgBox block placed in the ErrorMessage label, so the
            ' browser shows it as a popup. Its wording is looked up in Application state, keyed by
            ' the language plus the phrase.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relatest to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        If Not Trim(Me.SearchCriteria.Text) <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter a Search Criteria. Please use standard SQL Where clause syntax. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        strLoginID = Session("LoginID")

        ''build sql to test where criteria
        If Not IsNothing(SearchCriteria.Text) And Not Trim(SearchCriteria.Text) = "" Then

            ' The extra false term is meant to make the test statement return no rows; for example
            ' "Priority = 1" becomes "Priority = 1 and 1=2".
            strTestSQL = SearchCriteria.Text & " and 1=2"
            ' The name passed to CheckCriteria is the module name, except that Worklog maps to
            ' ComponentWorklog and TaskWorklog to TaskWorkLog; any other module name passes
            ' through unchanged.
            strSQLSyntax = Me.EAModule.SelectedItem.Text

            If Me.EAModule.SelectedItem.Text = "Worklog" Then
                strSQLSyntax = "ComponentWorklog"
            End If

            If Me.EAModule.SelectedItem.Text = "TaskWorklog" Then
                strSQLSyntax = "TaskWorkLog"
            End If

            'tests a non returning statement to see if syntax is ok
            objEAHelper = CreateObject("EasyAccess.biz")

            ' OrElse means CheckCriteria is called only when IsPlainCriteria accepts the text.
            ' IsPlainCriteria gets the raw text, while CheckCriteria gets the text with the false
            ' term appended.
            If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not objEAHelper.CheckCriteria(strSQLSyntax, strTestSQL, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Advanced Search Criteria is invalid. Please use Valid SQL Where Clause Syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

        End If

        'Checking to see if criteria has already been saved
        recSearchCriteria = New ADODB.Recordset

        objEAHelper = CreateObject("EasyAccess.biz")

        ' Duplicate check, where one matching row is enough. Quotes are doubled before being
        ' embedded, so O'Neil becomes O''Neil inside the literal. The match covers both Global
        ' rows and the user's own rows, so text already saved globally is refused even for a
        ' personal save, and the reverse.
        recSearchCriteria = objEAHelper.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') and " & " EAModule = '" & Replace(Me.EAModule.SelectedItem.Text, "'", "''") & "'" & " And Criteria = '" & Replace(Me.SearchCriteria.Text, "'", "''") & "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not recSearchCriteria.EOF Then
            recSearchCriteria.Close()
            objEAHelper = Nothing

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This Search Criteria has already been saved for this Module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        recSearchCriteria.Close()
        objEAHelper = Nothing

        'Save the criteria using easybiz
        strNewCriteria = Replace(Me.SearchCriteria.Text, "'", "''")

        objEA = CreateObject("EasyAccess.biz")

        ' When GlobalCriteria is checked the row is stored under AgentID "Global" instead of the
        ' login ID. That row then matches the Global branch of the queries for any login.
        If Not GlobalCriteria.Checked Then
            strResult = objEA.SaveSearchCriteria(strLoginID, strNewCriteria, Me.EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            strResult = objEA.SaveSearchCriteria("Global", strNewCriteria, Me.EAModule.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        objEA = Nothing


        'Following code updates the PreSavedCriteria DropDownList
        objEAHelper = CreateObject("EasyAccess.biz")

        ' The rebuild reads at most 999 rows for this module, sorted by criteria text. Each item's
        ' value is its CriteriaID, which DeleteCriteriaYes_Click reads back as the key to delete.
        recSearchCriteria = objEAHelper.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(Me.EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'clear the existing items from the dropdown
        PreSavedCriteria.Items.Clear()

        ' The blank first item stands for no selection; both delete handlers treat blank text as
        ' nothing chosen.
        PreSavedCriteria.Items.Add(" ")

        If Not recSearchCriteria.EOF Then
            recSearchCriteria.MoveFirst()
        End If

        Do Until recSearchCriteria.EOF

            ' Rows with a null Criteria are skipped, so the list can hold fewer items than the
            ' recordset.
            If Not IsDBNull(recSearchCriteria.Fields("Criteria").Value) Then
                Me.PreSavedCriteria.Items.Add(New ListItem(recSearchCriteria.Fields("Criteria").Value, recSearchCriteria.Fields("CriteriaID").Value))
            End If

            recSearchCriteria.MoveNext()
        Loop

        recSearchCriteria.Close()
        objEAHelper = Nothing

        'enable delete button
        DeletePreSavedCriteria.Enabled = True
        ' A save also cancels any pending delete confirmation by restoring the Delete button and
        ' disabling Yes and No.
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")

        'disable other buttons
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False

PROC_EXIT:
        Exit Sub

' On any trapped error the recordset is closed only if it is still open, the delete buttons return
' to their resting state, and a generic popup replaces the underlying error text.
PROC_ERR:
        If Not recSearchCriteria Is Nothing AndAlso recSearchCriteria.State = ADODB.ObjectStateEnum.adStateOpen Then recSearchCriteria.Close()
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""An error occurred while saving the Search Criteria."", vbExclamation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Exit Sub

    End Sub

    ''' <summary>
    ''' First step of a two-step delete. After checking that a module and a criteria are chosen, the
    ''' Delete button is disabled and relabelled as a question, and only then are Yes and No
    ''' enabled. DeleteCriteriaYes_Click or DeleteCriteriaNo_Click then ends the confirmation.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        ' Delete the Saved Criteria if the user clicks "yes" in the verification message

        ' Check EAModule value
        If Not Trim(Me.EAModule.SelectedItem.Text) <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Not Trim(Me.PreSavedCriteria.SelectedItem.Text) <> "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Search Criteria to Delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Are you sure?")
        DeleteCriteriaYes.Enabled = True
        DeleteCriteriaNo.Enabled = True
    End Sub
    ''' <summary>
    ''' Second step of the delete. The selection is checked again because it can change between the
    ''' two postbacks; a blank or missing item only resets the buttons.
    ''' </summary>
    Private Sub DeleteCriteriaYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
        'Delete the Selected Saved Criteria if the user clicks "yes" in the verification message
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' Set Objects
        Dim lngSearchId As Long
        Dim recSearchCriteria As New ADODB.Recordset
        Dim strAgentId As String
        Dim strResult As String
        Dim objEAHelper As Object
        Dim objEA As Object

        ' No Selected Criteria
        If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then

            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False

            Exit Sub
        Else
            ' Search Id of selected item or default (no item selected)
            lngSearchId = PreSavedCriteria.SelectedItem.Value
            strAgentId = Session("LoginID")

            objEAHelper = CreateObject("EasyAccess.biz")
            ' The delete condition also requires AgentID to be Global or the current login, so a
            ' CriteriaID belonging to another login matches no row.
            strResult = objEAHelper.EADelete("SearchCriteria", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And CriteriaID = " & lngSearchId, Session("LoginType"), Session("LoginID"), Session.SessionID)

            objEAHelper = Nothing
            '************************************
            ' Remove deleted item and update list
            '************************************
            objEA = CreateObject("EasyAccess.biz")
            ' The list is rebuilt for the currently selected module in the same way as after a
            ' save. The deleted item drops out, and the remaining items keep their CriteriaID
            ' values.
            recSearchCriteria = objEA.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "') And EAModule = '" & Replace(Me.EAModule.SelectedItem.Text, "'", "''") & "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            'Clear the DropdownList
            PreSavedCriteria.Items.Clear()

            'Add Default value to PreSavedCriteria DropDown List
            PreSavedCriteria.Items.Add(" ")

            If Not recSearchCriteria.EOF Then
                recSearchCriteria.MoveFirst()
            End If

            Do Until recSearchCriteria.EOF

                ' Check if value exists
                If Not IsDBNull(recSearchCriteria.Fields("Criteria").Value) Then
                    PreSavedCriteria.Items.Add(New ListItem(recSearchCriteria.Fields("Criteria").Value, recSearchCriteria.Fields("CriteriaID").Value))
                End If

                recSearchCriteria.MoveNext()
            Loop

            recSearchCriteria.Close()
            objEA = Nothing

            ' Both the success path and the empty-selection path end with the buttons in the same
            ' resting state that DeleteCriteriaNo_Click restores.
            DeletePreSavedCriteria.Enabled = True
            DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")

            DeleteCriteriaNo.Enabled = False
            DeleteCriteriaYes.Enabled = False
        End If

PROC_EXIT:
        Exit Sub

' Same clean-up as the save handler's error path, with a delete-specific message.
PROC_ERR:
        If Not recSearchCriteria Is Nothing AndAlso recSearchCriteria.State = ADODB.ObjectStateEnum.adStateOpen Then recSearchCriteria.Close()
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaNo.Enabled = False
        DeleteCriteriaYes.Enabled = False
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""An error occurred while deleting the Search Criteria."", vbExclamation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Exit Sub
    End Sub
    ''' <summary>
    ''' Cancels the confirmation started by DeletePreSavedCriteria_Click and leaves the list
    ''' untouched.
    ''' </summary>
    Private Sub DeleteCriteriaNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
        ' User clicks No, dont delete the Criteria, enable buttons and disable text boxes
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application(Session("Language") & " Delete Criteria")
        DeleteCriteriaYes.Enabled = False
        DeleteCriteriaNo.Enabled = False
    End Sub


End Class
