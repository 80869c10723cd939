Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class SLAAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles a click on SaveCriteria, which saves the typed criteria for the selected module. The
    ''' steps run in order: check that a module and criteria are entered, validate the syntax,
    ''' refuse an exact duplicate, save under the user's login or under "Global", rebuild the
    ''' PreSavedCriteria list, and reset the delete buttons. Any failed check writes a message and
    ''' exits before anything is saved.
    ''' </summary>
    Private Sub SaveCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCriteria.Click
        ' Errors are trapped only when tracing is off. A trapped error jumps to eh, which shows
        ' Err.Description in a critical message box.
        If Session("Tracing") = "False" Then
            On Error GoTo eh
        End If

Dim Criteria As String
Dim Recordset As ADODB.Recordset

' A blank module text means no module is chosen. Every message in this file goes into ErrorMessage
' as a VBScript MsgBox block. Its text is looked up in Application under the session language,
' then a space, then the English sentence.
If Trim(EAModule.SelectedItem.Text) = "" Then
    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    Exit Sub
End If

If Trim(SearchCriteria.Text) = "" Then
    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Search Criteria. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    Exit Sub
End If

'1. Check the Syntax of the Search Criteria to see it is valid
Dim newsearchcriteria As String
Dim newEAModule As String
Dim agentid As String
agentid = Session("LoginID")


If Not IsNothing(SearchCriteria.Text) And Trim(SearchCriteria.Text) <> "" Then
	' The text checked has " and 1=2" appended. IsPlainCriteria still sees the unchanged text, and
	' the unchanged text is what gets saved.
	newsearchcriteria=SearchCriteria.Text + " and 1=2"
	newEAModule=EAModule.SelectedItem.Text
	' Only the syntax check uses these renamed module names. "Worklog" becomes "IncidentWorklog"
	' and "TaskWorklog" becomes "TaskWorkLog". The duplicate lookup, the save and the list rebuild
	' below all keep the dropdown text.
	IF EAModule.SelectedItem.Text = "Worklog" Then
		newEAModule = "IncidentWorklog"
	End IF
	IF EAModule.SelectedItem.Text = "TaskWorklog" Then
		newEAModule = "TaskWorkLog"
	End IF
	Dim MyObject
	' OrElse stops at the first failing test, so the business object's CheckCriteria runs only
	' when IsPlainCriteria accepts the text.
	MyObject = CreateObject("EasyAccess.biz")
	'call the method here that will check that our criteria matches the correct syntax
    If Not IsPlainCriteria(SearchCriteria.Text) OrElse Not MyObject.CheckCriteria(newEAModule, newsearchcriteria, Session("LoginType"), Session("LoginID"), Session.SessionID) Then
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Advanced Search Criteria is invalid. Please use valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit sub
    end if
End if

'2. Check there is not already a Search Criteria existing for this EAModule and AgentID

Recordset = New ADODB.Recordset
Dim Biz
Biz = CreateObject("EasyAccess.biz")
' Looks for a row with exactly this criteria text and this module that is either global or owned
' by this login. At most one row is requested, because only its existence matters.
Recordset = Biz.EAGet("SearchCriteria", "CriteriaID", "(AgentID = 'Global' or AgentID = '" + Replace(Session("LoginID"),"'","''") + "') and  EAModule = '" + Replace(EAModule.SelectedItem.Text,"'","''") + "' And Criteria = '" + Replace(SearchCriteria.Text,"'","''") + "'", 1, "CriteriaID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

' The recordset is closed before this early exit as well as on the normal path.
If Not Recordset.EOF Then
	Recordset.Close()
	Biz = Nothing
	ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Search Criteria has already been saved for this Module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
	Exit Sub
End If

Recordset.Close()
Biz = Nothing



'3. Extract the Search Criteria from the SearchCriteria field

Criteria = Replace(SearchCriteria.Text, "'", "''")
	
'4. Declaring the object variables to create the connection to our COM object

Dim obj
Dim WLreturn As String
obj = CreateObject("EasyAccess.biz")
	
'A. Write the New Search Criteria to the SearchCriteria table
	
If GlobalCriteria.Checked=False Then
	' An unchecked GlobalCriteria stores the row under the login ID, and a checked one stores it
	' under "Global". Either way the row is returned by the "(AgentID = 'Global' or AgentID =
	' login)" filter used below.
	WLreturn = obj.SaveSearchCriteria(agentid, Criteria,Replace(EAModule.SelectedItem.Text,"'","''"), Session("LoginType"), Session("LoginID"), Session.SessionID)
Else
	WLreturn = obj.SaveSearchCriteria("Global", Criteria,Replace(EAModule.SelectedItem.Text,"'","''"), Session("LoginType"), Session("LoginID"), Session.SessionID)
End If

obj = Nothing
'B. Update the Criteria dropdown on the main search form so the new Criteria can be selected from the dropdown

Biz = CreateObject("EasyAccess.biz")
' Reloads up to 999 global and personal criteria for the module, sorted by text. The new entry
' then appears in the dropdown straight away.
Recordset = Biz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" + Replace(Session("LoginID"),"'","''") + "') And EAModule = '" + Replace(EAModule.SelectedItem.Text,"'","''") + "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
PreSavedCriteria.Items.Clear
	
' The blank first entry is what later trims to "" and reads as "no saved criteria chosen".
PreSavedCriteria.Items.Add(" ")
If Not Recordset.EOF Then
	Recordset.MoveFirst
End If

While Not Recordset.EOF
	If Not IsDBNull(Recordset.Fields("Criteria").Value) Then
		PreSavedCriteria.Items.Add(new ListItem(Recordset.Fields("Criteria").Value, Recordset.Fields("CriteriaID").Value))
	End If
	Recordset.MoveNext
End While
	
Recordset.Close
Biz = Nothing

' Puts the delete buttons back into their resting state: Delete enabled, and Yes and No disabled.
DeletePreSavedCriteria.Enabled=true
	
DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
DeleteCriteriaYes.Enabled=false
DeleteCriteriaNo.Enabled=false

Exit Sub

eh:
' Double quotes are doubled and CR and LF become spaces. This keeps the error text inside a
' single-line VBScript string literal.
ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
End sub
''' <summary>
''' This is the first step of a two-step delete. It only asks for confirmation, and the row is
''' removed later in DeleteCriteriaYes_Click.
''' </summary>
Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
	
If Trim(EAModule.SelectedItem.Text) = "" Then
    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the EAModule the Search Criteria relates to.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    Exit Sub
End If
	
' Choosing the blank " " entry trims to "", so it counts as nothing selected.
If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Search Criteria to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    Exit Sub
End If
	
' Delete is disabled while the question is open, so only Yes or No can proceed.
DeletePreSavedCriteria.Enabled=false
DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
DeleteCriteriaYes.Enabled=true
DeleteCriteriaNo.Enabled=true
End sub
''' <summary>
''' Deletes the chosen saved criteria after the user confirms, then rebuilds the list and resets the
''' buttons.
''' </summary>
Private Sub DeleteCriteriaYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaYes.Click
    If Session("Tracing") = "False" Then
        On Error GoTo eh
    End If
    
Dim Recordset As New ADODB.Recordset
' IsNothing covers an empty list. A blank entry also leads here, and in both cases the buttons are
' simply reset without deleting anything.
If IsNothing(PreSavedCriteria.SelectedItem) OrElse Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
	DeletePreSavedCriteria.Enabled=true
	DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
	DeleteCriteriaNo.Enabled=false
	DeleteCriteriaYes.Enabled=false
Else
	
	Dim CriteriaID As Long
	Dim AgentID, returnDelete As String
	Dim MyObject, Biz
	
	' The item value is the CriteriaID set when the list was built. Converting it to Long raises
	' an error for a non-numeric value.
	CriteriaID = PreSavedCriteria.SelectedItem.Value
	AgentID = Session("LoginID")
	
	MyObject = CreateObject("EasyAccess.biz")
	' The delete is limited to this ID, to this module, and to rows that are global or owned by
	' this login. An ID that matches none of these deletes no row.
	returnDelete = MyObject.EADelete("SearchCriteria", "CriteriaID = " + CStr(CriteriaID) + " And (AgentID = 'Global' or AgentID = '" + Replace(Session("LoginID"),"'","''") + "') And EAModule = '" + Replace(EAModule.SelectedItem.Text,"'","''") + "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
	MyObject = Nothing
	
	Biz = CreateObject("EasyAccess.biz")
	' The same reload as after a save, so a deleted entry disappears from the dropdown.
	Recordset = Biz.EAGet("SearchCriteria", "Criteria, CriteriaID", "(AgentID = 'Global' or AgentID = '" + Replace(Session("LoginID"),"'","''") + "') And EAModule = '" + Replace(EAModule.SelectedItem.Text,"'","''") + "'", 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
	
	PreSavedCriteria.Items.Clear
	
	PreSavedCriteria.Items.Add(" ")
	If Not Recordset.EOF Then
		Recordset.MoveFirst
	End If
	While Not Recordset.EOF
		If Not IsDBNull(Recordset.Fields("Criteria").Value) Then
			PreSavedCriteria.Items.Add(New ListItem(Recordset.Fields("Criteria").Value, Recordset.Fields("CriteriaID").Value))
		End If
		Recordset.MoveNext
	End While
	
	
	Recordset.Close
	Biz = Nothing
	DeletePreSavedCriteria.Enabled=true
	DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
	DeleteCriteriaNo.Enabled=false
	DeleteCriteriaYes.Enabled=false
	
End If

Exit sub

eh:
ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
End sub
Private Sub DeleteCriteriaNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCriteriaNo.Click
' Cancels the confirmation and restores the resting button state without touching the database.
DeletePreSavedCriteria.Enabled=true
DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
DeleteCriteriaYes.Enabled=false
DeleteCriteriaNo.Enabled=false
End sub

End Class
