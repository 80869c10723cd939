Option Strict Off
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic
Imports ADODB

Partial Class TaskAssociations
	Inherits System.Web.UI.Page

	''' <summary>
	''' Validates the form, then checks for a duplicate association. If AssociationDBID is empty it
	''' inserts a new row; otherwise it updates the row whose key AssociationDBID holds. On success
	''' it clears the selection state in session, resets the form and redirects back to this page.
	''' </summary>
	Private Sub AddAssociation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAssociation.Click

		' The error trap is set only when Tracing is exactly "False". Then any runtime error jumps
		' to NoTrace. With any other value, errors propagate to the caller.
		If Session("Tracing") = "False" Then
			On Error GoTo NoTrace
		End If
		' Response.Redirect ends the request with a ThreadAbortException, so nothing below runs
		' for a timed-out session. NoTrace does not report that exception.
		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If

		' Each used slot holds one "Field = value" assignment for EASave or EAUpdate. Slots 0 to 9
		' are filled for both paths. Slots 10 and 11 get submitter fields on insert and
		' last-modified fields on update.
		Dim QueryString(255) As Object
		Dim ReturnMessage As Object
		Dim bizObject As Object
		Dim oRs As New ADODB.Recordset
		Dim ModifiedDate As String
		Dim AssociationKey As Long

		' Each check writes a VBScript MsgBox into ErrorMessage and leaves before anything is
		' saved. The message text is looked up in Application under the session language followed
		' by the English sentence.
		If AssociatedEAModule.SelectedItem.Text = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select an EAModule to Association with this Task.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		If Trim(AssociatedID.Text) = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Associated TaskID.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' EAModuleID goes into the filters and into the EAModuleID assignment without quotes, so
		' it must be numeric.
		If EAModuleID.Text = "" Or Not IsNumeric(EAModuleID.Text) Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please enter the Associated EAModule ID. Use the Search function to select an Item.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' RecordLockTaskID identifies the task being edited. It becomes EAModuleID of the new or
		' updated association.
		If Session("RecordLockTaskID") Is Nothing Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You must be updating a Task in order to create Associations.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		If Trim(AssociationType.SelectedItem.Text) = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select the Association Type.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		If Trim(Status.SelectedItem.Text) = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select the Status of the Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' The selected AssociationType item supplies two fields: its Value is stored as the
		' primary type and its Text as the secondary type.
		If Not IsNothing(AssociationType.SelectedItem) Then
			QueryString(0) = "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "'"
			QueryString(1) = "SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "'"
		Else
			QueryString(0) = "PrimaryAssociationType = ''"
			QueryString(1) = "SecondaryAssociationType = ''"
		End If
		Dim dtNow As Date = Now
		' The parts are not zero padded, so a time of 9:05:07 is written as 9:5:7. The same string
		' serves as CreateDate on insert or LastModifiedDate on update.
		ModifiedDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow)

		' The association is always recorded from the Task side, with EAModule fixed to 'Task' and
		' the current task's ID.
		QueryString(2) = "EAModuleID = " & Session("RecordLockTaskID")
		QueryString(3) = "EAModule = 'Task'"
		' Left runs before the quotes are doubled, so the 50-character cut counts the user's own
		' characters.
		QueryString(4) = "SecondaryDescription = '" & Replace(Left(AssociatedDescription.Text, 50), "'", "''") & "'"
		QueryString(5) = "AssociatedEAModuleID = " & EAModuleID.Text
		QueryString(6) = "AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "'"
		QueryString(7) = "PrimaryDescription = '" & Replace(Left(PrimaryDescription.Text, 50), "'", "''") & "'"
		QueryString(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
		QueryString(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

		' Under Option Strict Off this compares the typed module ID with the session task ID. A
		' Task cannot be linked to itself.
		If AssociatedEAModule.SelectedItem.Text = "Task" And EAModuleID.Text = Session("RecordLockTaskID") Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You cannot Associate a Task to itself. Please select another item to Associate.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
			Exit Sub
		End If

		' An empty AssociationDBID means a new association. Otherwise it holds the key of the
		' association being modified.
		If Trim(AssociationDBID.Text) = "" Then

			'Test whether or not Association already exists. If it does, exit.
			bizObject = CreateObject("EasyAccess.biz")
			With bizObject
				' The duplicate test matches on the two types, the task, the associated module and
				' ID, and the status. Descriptions are not compared. The row limit of 1 is enough
				' because only the presence of a match matters.
				oRs = .EAGet("Association", "AssociationID", "PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Task' And EAModuleID = " & Session("RecordLockTaskID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			End With

			' A non-empty recordset means a duplicate exists. The recordset is closed and the
			' business object released before returning.
			If Not oRs.EOF() Then
				oRs.Close()
				bizObject = Nothing
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
				Exit Sub
			End If
			oRs.Close()
			bizObject = Nothing
			'----------------------------------------------------------------------------

			'Userinformation Enhancement
			QueryString(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
			' On insert, slots 10 and 11 record the submitter and the creation time.
			QueryString(11) = "CreateDate = '" & ModifiedDate & "'"
			'--------------------------------

			bizObject = CreateObject("EasyAccess.biz")
			With bizObject
				ReturnMessage = .EASave("Association", "AssociationID", QueryString, Session("LoginType"), Session("LoginID"), Session.SessionID)
			End With
			bizObject = Nothing
		Else
			' The key must parse as a Long because it is placed in the SQL as a bare number. Any
			' other text stops the update.
			If Not Long.TryParse(Trim(AssociationDBID.Text), AssociationKey) Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " Please select a valid Association to update.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
				Exit Sub
			End If

			bizObject = CreateObject("EasyAccess.biz")
			With bizObject
				' This is the same duplicate test, but it excludes the row being updated, so
				' saving an association with unchanged values does not match itself.
				oRs = .EAGet("Association", "AssociationID", "(PrimaryAssociationType = '" & Replace(AssociationType.SelectedItem.Value, "'", "''") & "' And SecondaryAssociationType = '" & Replace(AssociationType.SelectedItem.Text, "'", "''") & "' And EAModule = 'Task' And EAModuleID = " & Session("RecordLockTaskID") & " And AssociatedEAModuleID = " & EAModuleID.Text & " And AssociatedEAModule = '" & Replace(AssociatedEAModule.SelectedItem.Text, "'", "''") & "' And Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "') And Not AssociationID = " & CStr(AssociationKey), 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
			End With

			If Not oRs.EOF() Then
				oRs.Close()
				bizObject = Nothing
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " There is already an Association with the same values. Please specify a unique Association.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
				Exit Sub
			End If
			oRs.Close()
			bizObject = Nothing
			'----------------------------------------------------------------------------

			'Userinformation Enhancement
			QueryString(10) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
			' On update, the same two slots carry LastModifiedBy and LastModifiedDate instead.
			QueryString(11) = "LastModifiedDate = '" & ModifiedDate & "'"
			'--------------------------------

			bizObject = CreateObject("EasyAccess.biz")
			With bizObject
				' The key is passed as a string both as the record identifier and inside the
				' AssociationID filter.
				ReturnMessage = .EAUpdate(CStr(AssociationKey), "Association", "AssociationID = " & CStr(AssociationKey), Session("LoginID"), QueryString, Session("LoginType"), Session("LoginID"), Session.SessionID)
			End With
			bizObject = Nothing
		End If

		AssociationDBID.Text = ReturnMessage

		' Removing the highlight, record-lock and search-criteria keys makes the reloaded page
		' open with no association selected.
		Session.Remove("TaskHighlightedModuleAssociationID")
		Session.Remove("TaskAssociationSearchCriteria")

		Session.Remove("HighlightedTaskAssociationID")
		Session.Remove("RecordLockTaskAssociationID")
		Session.Remove("TaskAssociationSearchCriteria")


		' The first pre-saved criteria entry is blanked only when the list has items.
		If PreSavedCriteria.Items.Count > 0 Then
			PreSavedCriteria.SelectedIndex = 0
			PreSavedCriteria.SelectedItem.Text = ""
			PreSavedCriteria.SelectedItem.Value = ""
		End If

		' Setting SelectedIndex to 0 needs each of these lists to hold at least one item.
		AssociationType.SelectedIndex = 0
		Status.SelectedIndex = 0
		AssociationDBID.Text = ""
		AssociatedID.Text = ""
		Description.Text = ""
		AssociatedEAModule.SelectedIndex = 0
		EAModuleID.Text = ""
		AssociatedDescription.Text = ""
		' The delete button is restored to its normal caption, and the Yes and No confirmation
		' buttons are disabled.
		DeleteAssociation.Text = Application.Item(Session.Item("Language") & " Delete Association")
		DeleteAssociation.Enabled = True
		Yes.Enabled = False
		No.Enabled = False
		Response.Redirect("TaskAssociations.aspx")
		' Exit Sub stops the normal path from falling through into the NoTrace handler.
		Exit Sub

NoTrace:
		' ThreadAbortException comes from Response.Redirect and is not shown. For other errors,
		' double quotes become single quotes and CR and LF become spaces, so the VBScript string
		' literal stays closed and on one line.
		If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
	End Sub

End Class
