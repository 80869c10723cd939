Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports System.Data.SqlClient
Imports ADODB


Partial Public Class ServiceRequest
	Inherits System.Web.UI.Page


	Private Sub FinishRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishRequest.Click, SaveIncident.Click
		' The On Error handler is armed only when Session("Tracing") is exactly "False". In any
		' other case, exceptions propagate out of the handler unhandled. The ErrorCatch label at
		' the end is also reached by normal fall-through after a successful save, and there
		' Err.Number is 0.
		If Session("Tracing") = "False" Then On Error GoTo ErrorCatch

		' Setting Session.LCID changes the culture of the current request. It must come before the
		' date checks: IsDate, DateDiff and the implicit String-to-Date conversions of StartDate
		' and ResolutionDate all parse using that culture. A stored LCID of 0 is treated as "not
		' set" and leaves the default culture in place.
		If Not IsNothing(Session("LCID")) Then
			If Session("LCID") <> 0 Then
				Session.LCID() = CInt(Session("LCID"))
			End If
		End If
		' Response.Redirect ends the response by throwing ThreadAbortException. That is why the
		' ErrorCatch block at the end ignores that exception type instead of showing it as an
		' error.
		If Session("LoggedIn") Is Nothing Then
			Response.Redirect("Login.aspx?SessionTimeout=True")
		End If
		' Uses And rather than AndAlso, so CheckPermissions is always called. An LDAP-Contact
		' login may create an incident even when the permission check fails. The login ID has its
		' quotes doubled before being passed on.
		If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False And Session("LoginType") <> "LDAP-Contact" Then

			' Every user message is delivered as a client-side VBScript MsgBox written into the
			' ErrorMessage label. The text comes from Application.Item, keyed by the session
			' language code, a space and the English sentence. Changing the English wording
			' therefore changes the lookup key.
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create an Incident.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			Exit Sub
		End If

		Dim CreateDate As String
		Dim LastModifiedDate As String
		Dim LastModifiedBy As String
		' Each ColumnValues array holds "Column = value" SQL fragments at fixed slot positions per
		' column. Some slots are deliberately left unset (for example 10 and 33 here), and every
		' slot keeps its position when the array is handed to EASave or EAUpdate.
		Dim ColumnValues(255) As Object
		Dim NewColumnValues(255) As Object
		Dim objBizTalk As Object
		Dim objBizTalkAssetOutage As Object
		Dim objBizCommand As Object
		Dim objBizCommand1 As Object
		Dim RS As New ADODB.Recordset
		Dim NewRecordID As Object
		Dim AttributeID As Object
		Dim tmpRecordID As VariantType
		Dim AttributeUpdateResult As VariantType
		Dim ContactName As String
		Dim AssignedAgent As String
		Dim OutageSLA As String
		Dim StartTime As DateTime
		Dim EndTime As DateTime
		Dim CallDuration As Double


		' The required contact fields are checked in a fixed order: first name, last name, phone,
		' email. The first empty one shows its message, moves focus to that control and ends the
		' handler before anything is saved.
		If FirstName.Text = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the First Name of the Contact.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			SetFocus(FirstName)
			Exit Sub
		End If

		If LastName.Text = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Last Name of the Contact.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			SetFocus(LastName)
			Exit Sub
		End If

		If Phone.Text = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Phone Number of the Contact.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			SetFocus(Phone)
			Exit Sub
		End If

		If EMail.Text = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Email Address.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			SetFocus(EMail)
			Exit Sub
		End If

		' Status is mandatory only for agent-type logins. Contact and LDAP-Contact logins get a
		' default status in the next block instead of an error.
		If Trim(Status.SelectedItem.Text) = "" And Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Status.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			SetFocus(Status)
			Exit Sub
		End If

		' For contact logins with a blank status, the first list entry is selected and both its
		' text and value are overwritten with the localized "New". The list itself is changed for
		' the rest of this page's life.
		If Trim(Status.SelectedItem.Text) = "" And (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
			Status.SelectedIndex = 0
			Status.SelectedItem.Text = Application.Item(Session("Language") & " New")
			Status.SelectedItem.Value = Application.Item(Session("Language") & " New")
		End If


		' An empty summary stops the save silently: focus moves to Summary but no message is set.
		If Summary.Text = "" Then
			SetFocus(Summary)
			Exit Sub
		End If

		' StartDate is optional. When it is filled in, it must parse as a date under the culture
		' set from Session("LCID").
		If Not IsDate(StartDate.Text) And Not StartDate.Text = "" And Not IsNothing(StartDate.Text) Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			SetFocus(StartDate)
			Exit Sub
		End If

		' Closed or Resolved requires resolution text. A missing resolution date is filled with
		' the current time, so the ordering check below always has a date to compare.
		If Status.SelectedItem.Text = Application.Item(Session("Language") & " Closed") Or Status.SelectedItem.Text = Application.Item(Session("Language") & " Resolved") Then
			If Resolution.Text = "" Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " If the Status is Closed or Resolved, " & " then you must enter a Resolution.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
				SetFocus(Resolution)
				Exit Sub
			End If
			If ResolutionDate.Text = "" Then
				ResolutionDate.Text = Now()
			End If
		End If
		' Resolution text without a date does not stop the save. The date is filled with Now and
		' processing continues, so this message is replaced later when the success message is
		' written.
		If Not Resolution.Text = "" And ResolutionDate.Text = "" Then
			ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " If the Incident has Resolution Information, it must have a Resolution Date.") & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
			ResolutionDate.Text = Now()
		End If

		If Not IsNothing(StartDate.Text) And Not IsNothing(ResolutionDate.Text) And Not ResolutionDate.Text = "" And Not StartDate.Text = "" Then
			' DateDiff in seconds is negative when the start is later than the resolution. For
			' example, a start of 10:00:00 and a resolution of 09:30:00 on the same day gives
			' -1800, so the save is refused.
			If DateDiff("s", StartDate.Text, ResolutionDate.Text) < 0 Then

				ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Start Date is after the Resolution Date. Please correct.  "
				ErrorMessage.Text = ErrorMessage.Text & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
				SetFocus(ResolutionDate)
				Exit Sub
			End If
		End If

		Dim TimeString As String

		' Handles a request-field attribute that is currently being edited, whose ID the session
		' holds. This pending value is written back before the completeness checks below, so a
		' value typed but not yet stored is counted.
		If Not IsNothing(Session("RecordLockIncidentAttributeID")) Then
			If IsNumeric(Session("RecordLockIncidentAttributeID")) Then
				'Update the Attributes
				If Len(Trim(RequestField.Text)) <> 0 Then
					' NewColumnValues uses slots 0, 1 and 4 through 8. Slots 2 and 3 are never
					' assigned here, so they stay unset.
					NewColumnValues(0) = "Attribute = '" & Replace(Trim(RequestField.Text), "'", "''") & "'"
				Else
					NewColumnValues(0) = "Attribute = ''"
				End If

				If Len(Trim(RequestFieldValue.Text)) <> 0 Then
					NewColumnValues(1) = "AttributeValue = '" & Replace(Trim(RequestFieldValue.Text), "'", "''") & "'"
				Else
					NewColumnValues(1) = "AttributeValue = ''"
				End If

				NewColumnValues(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"

				If Len(Trim(Now())) <> 0 And IsDate(Now()) Then

					TimeString = ""
					Dim dtNow As Date = Now()
					' The timestamp is built as year-month-day hour:minute:second with no zero
					' padding. For example, the 3rd month and 7th day at 09:05:03 produce "-3-7
					' 9:5:3" after the year. Every TimeString in this handler uses this same
					' layout.
					TimeString = Year(dtNow) & "-" & Month(dtNow) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
					& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
					NewColumnValues(5) = "CreateDate = '" & Trim(TimeString) & "'"
				Else
					NewColumnValues(5) = "CreateDate = NULL"
				End If
				If Len(Trim(Now())) <> 0 And IsDate(Now()) Then

					TimeString = ""
					Dim dtNow As Date = Now()
					TimeString = Year(dtNow) & "-" & Month(dtNow) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
					& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

					NewColumnValues(6) = "LastModifiedDate = '" & Trim(TimeString) & "'"
				Else
					NewColumnValues(6) = "LastModifiedDate = NULL"
				End If
				' Submitter and LastModifiedBy are only set when the login ID is non-blank. With a
				' blank login, slots 7 and 8 stay unset.
				If Len(Trim(Session("LoginID"))) <> 0 Then
					LastModifiedBy = Trim(Session("LoginID"))
					NewColumnValues(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
				End If
				If Len(Trim(Session("LoginID"))) <> 0 Then
					NewColumnValues(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
				End If

				' AttributeID carries the WHERE condition, such as "AttributeID = 42", not a bare
				' number. The same pattern is used for the Incident, Change and Requisition
				' updates below.
				AttributeID = "AttributeID = " & Session("RecordLockIncidentAttributeID")

				' CreateDate is reused to hold the quote-escaped login ID. That value is what
				' EAUpdate receives as its fourth argument.
				CreateDate = Replace(Session("LoginID"), "'", "''")
				' VariantType is an Integer-backed enum, so assigning the session value converts
				' it to an integer. The IsNumeric check above is what lets this conversion
				' succeed.
				tmpRecordID = Session("RecordLockIncidentAttributeID")

				objBizCommand = CreateObject("EasyAccess.biz")

				AttributeUpdateResult = objBizCommand.EAUpdate( _
				tmpRecordID, "Attribute", AttributeID, CreateDate, NewColumnValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

				objBizCommand = Nothing
				' Removes the key and adds it back with the same ID, which leaves the session
				' pointing at the same attribute record.
				Session.Remove("RecordLockIncidentAttributeID")
				Session.Add("RecordLockIncidentAttributeID", tmpRecordID)

				objBizCommand = CreateObject("EasyAccess.biz")
				' Runs the notification rules for the updated attribute. The return value only
				' overwrites NewRecordID and is not read before being reassigned.
				NewRecordID = objBizCommand.CheckNotificationCriteria(tmpRecordID, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
				objBizCommand = Nothing

			End If
		End If

		' When the request-field grid has rows and a request is already locked, this looks for
		' this agent's attributes on the module with no value. The module name is the request type
		' with " Request" removed, so "Change Request" becomes "Change". Attributes both
		' unattached (ID 0) and attached to the current record are searched. Any row found blocks
		' the save.
		If DataGrid1.Items.Count > 0 Then
			If Not IsNothing(Session("RecordLockServiceRequestID")) Then
				objBizCommand = CreateObject("EasyAccess.biz")


				' CLng on the session ID fails if it is not numeric. That failure goes to
				' ErrorCatch when tracing is off.
				RS = objBizCommand.EAGet( _
				"Attribute", _
				"AttributeID", "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND (EAModuleID = 0 or  EAModuleID = " & CLng(Session("RecordLockServiceRequestID")) & " ) and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' AND (AttributeValue = Null or AttributeValue = '')", _
				99999, _
				"AttributeID", _
				 Session("LoginType"), Session("LoginID"), Session.SessionID)

				If RS.EOF = False Then
					RS.Close()
					objBizCommand = Nothing
					ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter a value for each Request Field. "
					ErrorMessage.Text = ErrorMessage.Text & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
					SetFocus(RequestFieldValue)
					Exit Sub
				Else
					RS.Close()
					objBizCommand = Nothing
				End If
			End If
		End If


		' A second completeness check covering only unattached attributes (EAModuleID 0). It runs
		' even when no request is locked yet, so a brand-new request is also checked. Incident
		' Request is mapped to 'Incident' explicitly, and other types use the same " Request"
		' stripping as above.
		If DataGrid1.Items.Count > 0 Then
			objBizCommand = CreateObject("EasyAccess.biz")
			If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then


				RS = objBizCommand.EAGet( _
				"Attribute", _
				"*", "EAModule = 'Incident' AND EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' AND (AttributeValue = Null or AttributeValue = '')", _
				99999, _
				"AttributeID", _
				 Session("LoginType"), Session("LoginID"), Session.SessionID)

			Else

				RS = objBizCommand.EAGet( _
				"Attribute", _
				"*", "EAModule = '" & Replace(Session("RecordLockPreDefinedServiceRequestType"), " Request", "") & "' AND EAModuleID = 0 and AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' AND (AttributeValue = Null or AttributeValue = '')", _
				99999, _
				"AttributeID", _
				 Session("LoginType"), Session("LoginID"), Session.SessionID)

			End If

			If RS.EOF = False Then
				RS.Close()
				objBizCommand = Nothing

				ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter a value for each Request Field. "
				ErrorMessage.Text = ErrorMessage.Text & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
				SetFocus(RequestFieldValue)
				Exit Sub
			Else
				RS.Close()
				objBizCommand = Nothing
			End If
		End If

		'This creates a new ServiceRequestInstance.
		'You will need to create a ServiceRequest Incident. 
		If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
			' With no contact chosen (as on a contact's own login), the contact ID falls back to
			' the login ID.
			If Not IsNothing(ContactID.SelectedItem) Then
				ColumnValues(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
			Else
				ColumnValues(0) = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
			End If
			ColumnValues(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
			ColumnValues(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
			ColumnValues(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
			ColumnValues(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
			ColumnValues(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
			ColumnValues(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
			ColumnValues(7) = "Priority = '" & Replace(Priority.SelectedItem.Value, "'", "''") & "'"
			ColumnValues(8) = "Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
			' With no SLA selected, "Default SLA" is stored and added to the list. A DropDownList
			' with items always reports a selected item, so the SLA lookup in the duration block
			' later reads this added entry.
			If Not IsNothing(SLA.SelectedItem) Then
				ColumnValues(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
			Else
				ColumnValues(9) = "SLAName = '" & "Default SLA" & "'"
				SLA.Items.Add("Default SLA")
			End If

			' A blank product is stored as NULL. Version, Platform and DB instead treat a
			' single-space value as the "nothing chosen" entry and store an empty string. A
			' missing list selection leaves the slot unset.
			If Not IsNothing(Product.SelectedItem) Then
				If Trim(Product.SelectedItem.Value) <> "" Then
					ColumnValues(11) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
				Else
					ColumnValues(11) = "Product = NULL"
				End If
			End If
			If Not IsNothing(Version.SelectedItem) Then
				If Version.SelectedItem.Value <> " " Then
					ColumnValues(12) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
				Else
					ColumnValues(12) = "Version = ''"
				End If
			End If

			If Not IsNothing(Platform.SelectedItem) Then
				If Platform.SelectedItem.Value <> " " Then
					ColumnValues(13) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
				Else
					ColumnValues(13) = "Platform = ''"
				End If
			End If
			If Not IsNothing(Database.SelectedItem) Then
				If Database.SelectedItem.Value <> " " Then
					ColumnValues(14) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
				Else
					ColumnValues(14) = "DB = ''"
				End If
			End If

			ColumnValues(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"

			' With no start date entered, the start is stamped with the current time. When
			' Session("ServerTime") is "Enabled", that time comes from GetServerTime. Both inner
			' branches then write the same StartDate fragment.
			If StartDate.Text = "" Then
				If Session("ServerTime") = "Enabled" Then
					StartTime = GetServerTime()
				Else
					StartTime = Now
				End If
				TimeString = Year(StartTime) & "-" & Month(StartTime) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(StartTime) & " " _
					& Hour(StartTime) & ":" & Minute(StartTime) & ":" & Second(StartTime)


				If Session("ServerTime") = "Enabled" Then
					ColumnValues(16) = "StartDate = '" & TimeString & "'"
				Else
					ColumnValues(16) = "StartDate = '" & TimeString & "'"
				End If
			Else
				' The entered text is converted to a DateTime using the session culture, then
				' re-emitted in the fixed year-month-day layout. That way the database receives
				' the same format whatever the user's locale.
				StartTime = StartDate.Text
				TimeString = Year(StartTime) & "-" & Month(StartTime) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(StartTime) & " " _
					& Hour(StartTime) & ":" & Minute(StartTime) & ":" & Second(StartTime)
				ColumnValues(16) = "StartDate = '" & TimeString & "'"
			End If

			ColumnValues(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"

			ColumnValues(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"

			If Not IsNothing(AssignedTo.SelectedItem) Then
				' A single-space agent entry, like no selection at all, is stored as an empty
				' AssignedTo.
				If Not IsNothing(AssignedTo.SelectedItem) AndAlso AssignedTo.SelectedItem.Text <> " " Then
					ColumnValues(19) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues(19) = "AssignedTo = ''"
				End If
			Else
				ColumnValues(19) = "AssignedTo = ''"
			End If


			' When no group is chosen and group assignment is enabled, the group list is rebuilt
			' from getAssignToGroup using the four tier selections. After Clear, the DropDownList
			' reports its first item as selected. So if the result is "Network" then "Desktop",
			' the block below stores "Network". An empty result leaves the group blank.
			If Not IsNothing(AssignedToGroup.SelectedItem) Then
				If Trim(AssignedToGroup.SelectedItem.Text) = "" Then
					If Session("GroupAssignments") = "Enabled" Then

						Dim RS2 As New ADODB.Recordset
						Dim ParamArray1(4) As Object
						Dim objBizStart As Object

						' A missing or single-space tier selection is passed as an empty string,
						' keeping all four positions of ParamArray1 filled. ParamArray1(4) is
						' never set.
						If Not IsNothing(Product.SelectedItem) AndAlso Not Product.SelectedItem.Value = " " Then
							ParamArray1(0) = Product.SelectedItem.Value
						Else
							ParamArray1(0) = ""
						End If
						If Not IsNothing(Version.SelectedItem) AndAlso Not Version.SelectedItem.Value = " " Then
							ParamArray1(1) = Version.SelectedItem.Value
						Else
							ParamArray1(1) = ""
						End If
						If Not IsNothing(Platform.SelectedItem) AndAlso Not Platform.SelectedItem.Value = " " Then
							ParamArray1(2) = Platform.SelectedItem.Value
						Else
							ParamArray1(2) = ""
						End If
						If Not IsNothing(Database.SelectedItem) AndAlso Not Database.SelectedItem.Value = " " Then
							ParamArray1(3) = Database.SelectedItem.Value
						Else
							ParamArray1(3) = ""
						End If

						objBizStart = CreateObject("EasyAccess.biz")
						If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

							RS2 = objBizStart.getAssignToGroup( _
								"Incident", ParamArray1, Session("LoginType"), Session("LoginID"), Session.SessionID)

						Else
							RS2 = objBizStart.getAssignToGroup( _
								"Change", ParamArray1, Session("LoginType"), Session("LoginID"), Session.SessionID)
						End If

						AssignedToGroup.Items.Clear()
						Do While RS2.EOF = False
							AssignedToGroup.Items.Add(RS2.Fields("GroupName").Value)
							RS2.MoveNext()
						Loop
						' The recordset is closed right after its rows are copied into the list.
						RS2.Close()

						objBizStart = Nothing

					End If
				End If
			End If

			If Not IsNothing(AssignedToGroup.SelectedItem) Then
				If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
					ColumnValues(20) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues(20) = "AssignedToGroup = ''"
				End If
			Else
				ColumnValues(20) = "AssignedToGroup = ''"
			End If

			If Not IsNothing(CauseType.SelectedItem) Then
				If CauseType.SelectedItem.Text <> " " Then
					ColumnValues(21) = "CauseType = '" & Replace(CauseType.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues(21) = "CauseType = ''"
				End If
			Else
				ColumnValues(21) = "CauseType = ''"
			End If

			If ResolutionDate.Text <> "" Then

				' StartTime is reused to parse the resolution date, which was already validated or
				' filled with Now above.
				StartTime = ResolutionDate.Text
				TimeString = Year(StartTime) & "-" & Month(StartTime) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(StartTime) & " " _
					& Hour(StartTime) & ":" & Minute(StartTime) & ":" & Second(StartTime)
				ColumnValues(22) = "ResolutionDate = '" & Replace(TimeString, "'", "''") & "'"
			Else
				ColumnValues(22) = "ResolutionDate  = NULL"
			End If

			If Resolution.Text <> "" Then

				ColumnValues(23) = "ResolutionSummary = '" & Replace(Resolution.Text, "'", "''") & "'"
			Else
				ColumnValues(23) = "ResolutionSummary  = ''"
			End If

			' An existing record keeps the Submitter shown on the form, and a new one records the
			' current login. Submitter.Text is overwritten with the login only after this slot is
			' built.
			If IncidentID.Text <> "" And Not IsNothing(IncidentID) Then
				ColumnValues(24) = "Submitter = '" & Replace(Submitter.Text, "'", "''") & "'"
			Else
				ColumnValues(24) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
			End If

			' An asset is only written when one is chosen. Otherwise slot 25 stays unset and the
			' stored asset is not part of this save.
			If Not IsNothing(AssetDropDownList.SelectedItem) Then
				If AssetDropDownList.SelectedItem.Value <> " " Then
					ColumnValues(25) = "IncidentAssetID = '" & Replace(AssetDropDownList.SelectedItem.Value, "'", "''") & "'"
				End If
			End If

			If CompanyDropDownList.SelectedItem.Text <> " " Then

				ColumnValues(26) = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"

			Else
				ColumnValues(26) = "CompanyName = ''"
			End If

			' A new incident leaves slot 27 as an empty string rather than an IncidentID
			' condition.
			If IncidentID.Text <> "" And Not IsNothing(IncidentID.Text) Then
				ColumnValues(27) = "IncidentID = " & CLng(IncidentID.Text)
			Else
				ColumnValues(27) = ""
			End If

			If LDAPSite.Text <> "" Then

				ColumnValues(28) = "Site = '" & Replace(LDAPSite.Text, "'", "''") & "'"

			Else
				ColumnValues(28) = "Site  = ''"
			End If

			If LDAPDepartment.Text <> "" Then

				ColumnValues(29) = "Department = '" & Replace(LDAPDepartment.Text, "'", "''") & "'"

			Else
				ColumnValues(29) = "Department  = ''"
			End If

			' BusinessUnit and Organization count as blank when they hold only spaces. Site and
			' Department, above, compare the raw text with "".
			If Not Len(Trim(BusinessUnit.Text)) = 0 Then

				ColumnValues(30) = "BusinessUnit = '" & Replace(BusinessUnit.Text, "'", "''") & "'"

			Else
				ColumnValues(30) = "BusinessUnit  = ''"
			End If

			If Not Len(Trim(Organization.Text)) = 0 Then

				ColumnValues(31) = "Organization = '" & Replace(Organization.Text, "'", "''") & "'"

			Else
				ColumnValues(31) = "Organization = ''"
			End If

			'Compute Duration here
			If Status.SelectedItem.Value = Application.Item(Session("Language") & " Closed") _
				Or Status.SelectedItem.Value = Application.Item(Session("Language") & " Resolved") Then

				' Duration is computed only for Closed or Resolved records that have both dates.
				' The CalculateOutage result for the start, the end and the SLA name is divided by
				' 60 and shown in Duration.
				If Not StartDate.Text = "" And Not IsNothing(StartDate.Text) _
					And Not ResolutionDate.Text = "" And Not IsNothing(ResolutionDate.Text) Then

					StartTime = StartDate.Text
					EndTime = ResolutionDate.Text
					' A single-space SLA value means no SLA was chosen, so the outage is
					' calculated against "Default SLA".
					OutageSLA = SLA.SelectedItem.Value
					If OutageSLA = " " Then OutageSLA = "Default SLA"
					objBizCommand1 = CreateObject("EasyAccess.biz")
					CallDuration = objBizCommand1.CalculateOutage( _
					 StartTime, EndTime, OutageSLA)
					objBizCommand1 = Nothing
					Duration.Text = CallDuration / 60.0

					' Duration.Text is formatted with the session culture, so a decimal comma is
					' swapped for a point to give a numeric SQL literal. For example, 90 / 60 =
					' 1.5 shown as "1,5" is stored as "CallDuration = 1.5".
					ColumnValues(32) = "CallDuration = " & Replace(Duration.Text, ",", ".")

				End If
			End If

			Submitter.Text = Session("LoginID")

			' LastModifiedDate holds the login ID. It is passed as the fourth argument to
			' EAUpdate, the same position that receives the escaped login in the attribute update.
			LastModifiedDate = Session("LoginID")

			' An empty IncidentID means a new record. The create stamp, modifier and modify stamp
			' all share one timestamp, and EASave returns the new ID.
			If IncidentID.Text = "" Then
				TimeString = ""
				Dim dtNow As Date = Now()
				TimeString = Year(dtNow) & "-" & Month(dtNow) _
				& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
				& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

				ColumnValues(34) = "CreateDate = '" & Trim(TimeString) & "'"

				ColumnValues(35) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
				ColumnValues(36) = "LastModifiedDate = '" & Trim(TimeString) & "'"


				objBizTalk = CreateObject("EasyAccess.biz")


				NewRecordID = objBizTalk.EASave( _
				"Incident", "IncidentID", _
				ColumnValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

				objBizTalk = Nothing
				' The new ID is shown on the page and stored in both lock-related session keys.
				' Later saves in this session then update the record instead of creating another
				' one.
				IncidentID.Text = NewRecordID
				' The label is "Request" joined directly to the ID with no space, unlike the
				' Change branch, which uses the localized word and a space.
				IncidentLabel.Text = "Request" & NewRecordID

				Session.Remove("RecordLockServiceRequestID")
				Session.Add("RecordLockServiceRequestID", NewRecordID)

				Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
				Session.Add("RecordLockServiceRequestIDTryAndGetLock", NewRecordID)

			Else
				' The update targets the incident by its numeric ID. CLng fails on non-numeric
				' text, and that failure goes to ErrorCatch.
				AttributeID = "IncidentID = " & CLng(IncidentID.Text)
				tmpRecordID = IncidentID.Text


				objBizTalk = CreateObject("EasyAccess.biz")


				NewRecordID = objBizTalk.EAUpdate( _
				tmpRecordID, "Incident", AttributeID, LastModifiedDate, ColumnValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

				objBizTalk = Nothing

			End If

			Dim RecordID As VariantType
			Dim NotificationSent As Boolean

			' Converting IncidentID.Text to the Integer-backed VariantType gives the numeric
			' record ID used by the follow-up calls.
			RecordID = IncidentID.Text
			CreateDate = Session("LoginID")

			objBizCommand = CreateObject("EasyAccess.biz")

			' After the save, the follow-up steps run in order: notification rules, SLA check,
			' then predefined approvals. Each uses a fresh component instance that is released
			' straight after its call.
			NotificationSent = objBizCommand.CheckNotificationCriteria( _
			RecordID, CreateDate, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizCommand = Nothing


			objBizCommand = CreateObject("EasyAccess.biz")
			NewRecordID = objBizCommand.checkSLA(RecordID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
			objBizCommand = Nothing


			objBizTalkAssetOutage = CreateObject("EasyAccess.biz")


			NewRecordID = objBizTalkAssetOutage.checkPreDefinedApprovals( _
			RecordID, "Incident", CreateDate, Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizTalkAssetOutage = Nothing
			' An incident is auto-assigned to an agent only when a group is chosen, no agent is
			' chosen and Session("AgentAssignments") is "Enabled". AssignToAgent picks the agent
			' from the group name.
			If Not IsNothing(AssignedToGroup.SelectedItem) And Not IsNothing(AssignedTo.SelectedItem) Then
				If Trim(AssignedTo.SelectedItem.Text) = "" And Session("AgentAssignments") = "Enabled" Then
					If Not Trim(AssignedToGroup.SelectedItem.Text) = "" Then
						'assign
						ContactName = AssignedToGroup.SelectedItem.Text

						objBizTalkAssetOutage = CreateObject("EasyAccess.biz")

						AssignedAgent = objBizTalkAssetOutage.AssignToAgent( _
						"Incident", RecordID, ContactName, Session("LoginType"), Session("LoginID"), Session.SessionID)
						objBizTalkAssetOutage = Nothing
					End If
				End If
			End If

			Dim AssignToFlag As Boolean
			' The assignment count check only runs when agent assignment is enabled. Its result is
			' kept in AssignToFlag.
			If Session("AgentAssignments") = "Enabled" Then
				objBizTalkAssetOutage = CreateObject("EasyAccess.biz")
				AssignToFlag = objBizTalkAssetOutage.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
				objBizTalkAssetOutage = Nothing
			End If


			objBizCommand = CreateObject("BizClass.NET")
			' Attaches this agent's unattached Incident attributes (EAModuleID 0) to the saved
			' record. This must run after the save, because it needs the final ID. CInt is used
			' here, where the other branches use CLng.
			NewRecordID = objBizCommand.EASQL( _
			"Update Attribute set EAModuleID = " & CInt(RecordID) & " Where EAModuleID = 0 and AgentID = '" & _
			Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Incident'", _
			 Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizCommand = Nothing
		End If

		If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then

			' A Change request needs Create permission when new and Modify permission when it
			' already has an ID. Missing permission stops before anything is saved.
			If Trim(IncidentID.Text) = "" Then
				If (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False) Then
					ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & " "" " & Application.Item(Session("Language") & " You do not have permission to Create a Change Request.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
					Exit Sub

				End If
			End If
			If Trim(IncidentID.Text) <> "" Then
				If (CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Change") = False) Then
					ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & " "" You do not have permission to Modify a Change Service Request " & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
					Exit Sub

				End If
			End If

			' Change records use their own slot layout and column names: ZipCode, Tier1 to Tier4,
			' Phone, EMail, Company, CompletionType and Planned dates. Status is taken from the
			' item's text rather than its value.
			Dim ServiceRequestID As Object
			Dim LockedBy As String
			Dim ColumnValues2(255) As Object
			If Not IsNothing(ContactID.SelectedItem) Then
				ColumnValues2(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
			Else
				ColumnValues2(0) = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
			End If
			ColumnValues2(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
			ColumnValues2(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
			ColumnValues2(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
			ColumnValues2(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
			ColumnValues2(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
			ColumnValues2(6) = "ZipCode = '" & Replace(Zip.Text, "'", "''") & "'"

			ColumnValues2(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
			' A priority with blank text is stored as NULL. Otherwise its value must convert with
			' CLng.
			If Not IsNothing(Priority.SelectedItem) Then
				If Trim(Priority.SelectedItem.Text) <> "" Then
					ColumnValues2(7) = "Priority = " & CLng(Priority.SelectedItem.Value)
				Else
					ColumnValues2(7) = "Priority = " & "NULL"
				End If
			End If
			If Not IsNothing(Product.SelectedItem) Then
				' The four tiers store the display text of the selected item, not its value. A
				' blank selection stores an empty string.
				If Trim(Product.SelectedItem.Text) <> "" Then
					ColumnValues2(17) = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues2(17) = "Tier1 = ''"
				End If
			End If
			If Not IsNothing(Version.SelectedItem) Then
				If Trim(Version.SelectedItem.Text) <> "" Then
					ColumnValues2(18) = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues2(18) = "Tier2 = ''"
				End If
			End If
			If Not IsNothing(Platform.SelectedItem) Then
				If Trim(Platform.SelectedItem.Text) <> "" Then
					ColumnValues2(19) = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues2(19) = "Tier3 = ''"
				End If
			End If
			If Not IsNothing(Database.SelectedItem) Then
				If Trim(Database.SelectedItem.Text) <> "" Then
					ColumnValues2(20) = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues2(20) = "Tier4 = ''"
				End If
			End If

			ColumnValues2(21) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
			ColumnValues2(22) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
			ColumnValues2(23) = "EMail = '" & Replace(EMail.Text, "'", "''") & "'"
			If Trim(AssignedTo.SelectedItem.Text) <> "" Then
				ColumnValues2(24) = "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'"
			Else
				ColumnValues2(24) = "AssignedTo = ''"
			End If

			If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
				ColumnValues2(25) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
			Else
				ColumnValues2(25) = "AssignedToGroup = ''"
			End If

			If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then

				ColumnValues2(29) = "Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"

			Else
				ColumnValues2(29) = "Company = ''"
			End If
			If LDAPSite.Text <> "" Then

				ColumnValues2(30) = "Site = '" & Replace(LDAPSite.Text, "'", "''") & "'"

			Else
				ColumnValues2(30) = "Site  = ''"
			End If
			If LDAPDepartment.Text <> "" Then

				ColumnValues2(31) = "Department = '" & Replace(LDAPDepartment.Text, "'", "''") & "'"

			Else
				ColumnValues2(31) = "Department  = ''"
			End If
			If Not Len(Trim(BusinessUnit.Text)) = 0 Then

				ColumnValues2(32) = "BusinessUnit = '" & Replace(BusinessUnit.Text, "'", "''") & "'"

			Else
				ColumnValues2(32) = "BusinessUnit  = ''"
			End If
			If Not Len(Trim(Organization.Text)) = 0 Then

				ColumnValues2(33) = "Organization = '" & Replace(Organization.Text, "'", "''") & "'"

			Else
				ColumnValues2(33) = "Organization  = ''"
			End If

			' Stores the asset's display text as ChangeAssetID, and a blank selection stores an
			' empty string.
			If Not IsNothing(AssetDropDownList.SelectedItem) Then
				If Trim(AssetDropDownList.SelectedItem.Text) <> "" Then
					ColumnValues2(36) = "ChangeAssetID = '" & Replace(AssetDropDownList.SelectedItem.Text, "'", "''") & "'"
				Else
					ColumnValues2(36) = "ChangeAssetID = ''"
				End If
			End If
			' On a Change, the resolution text becomes CompletionType, the resolution date becomes
			' PlannedEndDate and the start date becomes PlannedStartDate. A date that does not
			' parse leaves its slot unset instead of failing.
			If Resolution.Text <> "" Then

				ColumnValues2(37) = "CompletionType = '" & Replace(Resolution.Text, "'", "''") & "'"
			Else
				ColumnValues2(37) = "CompletionType  = ''"
			End If
			If ResolutionDate.Text <> "" Then
				If IsDate(ResolutionDate.Text) Then

					TimeString = ""
					' Each Year, Month, Day, Hour, Minute and Second call converts the text again
					' under the session culture.
					TimeString = Year(ResolutionDate.Text) & "-" & Month(ResolutionDate.Text) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(ResolutionDate.Text) & " " _
					& Hour(ResolutionDate.Text) & ":" & Minute(ResolutionDate.Text) & ":" & Second(ResolutionDate.Text)

					ColumnValues2(38) = "PlannedEndDate = '" & TimeString & "'"
				End If
			End If
			If StartDate.Text <> "" Then
				If IsDate(StartDate.Text) Then

					TimeString = ""
					TimeString = Year(StartDate.Text) & "-" & Month(StartDate.Text) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(StartDate.Text) & " " _
					& Hour(StartDate.Text) & ":" & Minute(StartDate.Text) & ":" & Second(StartDate.Text)

					ColumnValues2(39) = "PlannedStartDate = '" & TimeString & "'"
				End If
			End If
			' A new Change gets CreateDate, Submitter, LastModifiedBy and LastModifiedDate, all
			' stamped from the same dtNow so the timestamps match. An existing one only refreshes
			' the two LastModified slots.
			If Trim(IncidentID.Text) = "" Then
				Dim dtNow As Date = Now()
				If Len(Trim(Now())) <> 0 And IsDate(Now()) Then

					TimeString = ""
					TimeString = Year(dtNow) & "-" & Month(dtNow) _
					& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
					& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

					ColumnValues2(45) = "CreateDate = '" & Trim(TimeString) & "'"
				End If
				TimeString = ""
				TimeString = Year(dtNow) & "-" & Month(dtNow) _
				& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
				& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

				ColumnValues2(46) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
				ColumnValues2(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
				ColumnValues2(48) = "LastModifiedDate = '" & Trim(TimeString) & "'"

			Else
				TimeString = ""
				Dim dtNow As Date = Now()
				TimeString = Year(dtNow) & "-" & Month(dtNow) _
				& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
				& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

				ColumnValues2(47) = "LastModifiedBy = " & "'" & Replace(Session("LoginID"), "'", "''") & "'"
				ColumnValues2(48) = "LastModifiedDate = '" & Trim(TimeString) & "'"
			End If
			LastModifiedDate = Session("LoginID")
			If Trim(IncidentID.Text) = "" Then

				objBizCommand = CreateObject("EasyAccess.biz")


				' EASave returns the new Change ID. The button caption switches to the localized
				' "Modify" wording.
				NewRecordID = objBizCommand.EASave( _
				"Change", "ChangeID", _
				ColumnValues2, Session("LoginType"), Session("LoginID"), Session.SessionID)


				objBizCommand = Nothing

				IncidentID.Text = NewRecordID
				IncidentLabel.Text = Application.Item(Session("Language") & " Request") & " " & NewRecordID
				SaveIncident.Text = Application.Item(Session("Language") & " Modify")

				Session.Remove("RecordLockServiceRequestID")
				Session.Add("RecordLockServiceRequestID", NewRecordID)

				Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
				Session.Add("RecordLockServiceRequestIDTryAndGetLock", NewRecordID)

			Else
				'Okay update the incident
				If Not IsNothing(Session("RecordLockServiceRequestID")) Then
					' Before updating an existing Change, the record lock is rechecked; per the
					' code's own comment, checkRecordLock returns "False" when nobody holds it. If
					' another user holds it, the page shows who, keeps the ID in session, calls
					' LockIncident and ends without saving.
					If IsNumeric(Session("RecordLockServiceRequestID")) Then
						ServiceRequestID = Session("RecordLockServiceRequestID")
						'Retry to get the lock
						objBizCommand = CreateObject("BizClass.NET")
						LockedBy = objBizCommand.checkRecordLock(ServiceRequestID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
						objBizCommand = Nothing
						'See if we really got the lock ("False" when no one holds it)
						If LockedBy <> "False" And LockedBy <> Session("LoginID") Then
							Response.Write("<script language=""vbscript"">MsgBox(""The record is currently locked by " & LockedBy & ". You will not be able to make changes to this Incident."")</" & "script>")
							Session.Remove("RecordLockServiceRequestID")
							Session.Add("RecordLockServiceRequestID", ServiceRequestID)
							LockIncident()
							Exit Sub
						Else
							'Got the lock, need to set it back to available to continue with the submitter lock
							objBizCommand = CreateObject("BizClass.NET")
							NewRecordID = objBizCommand.deleteRecordLock(ServiceRequestID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
							objBizCommand = Nothing

							objBizCommand = CreateObject("BizClass.NET")
							NewRecordID = objBizCommand.getRecordLock(ServiceRequestID, Replace(Session("LoginID"), "'", "''"), "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
							objBizCommand = Nothing
						End If
					End If
				End If


				AttributeID = "ChangeID = " & CLng(IncidentID.Text)

				tmpRecordID = IncidentID.Text

				objBizCommand = CreateObject("EasyAccess.biz")


				NewRecordID = objBizCommand.EAUpdate( _
				tmpRecordID, "Change", AttributeID, LastModifiedDate, ColumnValues2, Session("LoginType"), Session("LoginID"), Session.SessionID)


				objBizCommand = Nothing

			End If

			' Application.Lock serializes writes to these shared application values across
			' concurrent requests. The two values record when a Change was last saved and which
			' session saved it.
			Application.Lock()
			Application.Item("ChangeDBTimestamp") = Now()
			Application.Item("ChangeSubmitterSessionID") = Request("ASP.NET_SessionID")
			Application.UnLock()

			' Session.Add replaces any earlier value under this key. The value is whatever the
			' save or update call above returned.
			Session.Add("RecordLockChangeID", NewRecordID)

			' RecordID is an Object here, holding the ID text. It is converted with CLng only when
			' building the attribute update.
			Dim RecordID As Object
			Dim NotificationSent As Boolean

			RecordID = IncidentID.Text
			CreateDate = Session("LoginID")

			objBizCommand = CreateObject("EasyAccess.biz")

			NotificationSent = objBizCommand.CheckNotificationCriteria( _
			RecordID, CreateDate, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizCommand = Nothing


			objBizCommand = CreateObject("EasyAccess.biz")
			NewRecordID = objBizCommand.checkSLA(RecordID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
			objBizCommand = Nothing

			objBizCommand = CreateObject("EasyAccess.biz")


			' Change records also run predefined tasks, which incidents do not. These run before
			' predefined approvals.
			NewRecordID = objBizCommand.checkPreDefinedTasks( _
			RecordID, "Change", CreateDate, Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizCommand = Nothing

			objBizCommand = CreateObject("EasyAccess.biz")


			NewRecordID = objBizCommand.checkPreDefinedApprovals( _
			RecordID, "Change", CreateDate, Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizCommand = Nothing
			If Not IsNothing(AssignedToGroup.SelectedItem) Then
				If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
					' OrElse lets a missing agent selection count as "no agent" without touching a
					' null item. Auto-assignment then follows the chosen group.
					If (IsNothing(AssignedTo.SelectedItem) OrElse Trim(AssignedTo.SelectedItem.Text) = "") And Session("AgentAssignments") = "Enabled" Then

						ContactName = AssignedToGroup.SelectedItem.Text

						objBizCommand = CreateObject("EasyAccess.biz")
						AssignedAgent = objBizCommand.AssignToAgent( _
							"Change", RecordID, ContactName, Session("LoginType"), Session("LoginID"), Session.SessionID)
						objBizCommand = Nothing
					End If
				End If
			End If

			objBizCommand = CreateObject("BizClass.NET")
			' Links this agent's unattached Change attributes to the saved Change. This must run
			' after the ID is known.
			NewRecordID = objBizCommand.EASQL( _
			"Update Attribute set EAModuleID = " & CLng(RecordID) & " Where EAModuleID = 0 and AgentID = '" & _
			Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Change'", _
			 Session("LoginType"), Session("LoginID"), Session.SessionID)

			objBizCommand = Nothing
		End If

		If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
			' IIf picks Create or Modify from whether an ID exists. The refusal text names Create
			' in both cases.
			If (CheckPermissions(Replace(Session("LoginID"), "'", "''"), IIf(Trim(IncidentID.Text) = "", "Create", "Modify"), "Requisition") = False) Then
				ErrorMessage.Text = "<script language=""vbscript"">MsgBox " & " "" " & Application.Item(Session("Language") & " You do not have permission to Create a Requisition Request.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"
				Exit Sub
			End If

			Dim ColumnValues3(255) As Object
			If Not IsNothing(ContactID.SelectedItem) Then
				ColumnValues3(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'"
			Else
				ColumnValues3(0) = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
			End If
			ColumnValues3(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
			ColumnValues3(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
			ColumnValues3(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
			ColumnValues3(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
			ColumnValues3(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
			ColumnValues3(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
			' Priority is written only when its text is non-blank, so a blank priority leaves slot
			' 7 unset rather than storing NULL.
			If Not IsNothing(Priority.SelectedItem) Then
				If Trim(Priority.SelectedItem.Text) <> "" Then ColumnValues3(7) = "Priority = " & CLng(Priority.SelectedItem.Value)
			End If
			ColumnValues3(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
			' Each tier, agent and group slot is written only when a selection exists, with its
			' text trimmed. A missing selection leaves the slot unset.
			If Not IsNothing(Product.SelectedItem) Then ColumnValues3(11) = "Product = '" & Replace(Trim(Product.SelectedItem.Text), "'", "''") & "'"
			If Not IsNothing(Version.SelectedItem) Then ColumnValues3(12) = "Version = '" & Replace(Trim(Version.SelectedItem.Text), "'", "''") & "'"
			If Not IsNothing(Platform.SelectedItem) Then ColumnValues3(13) = "Platform = '" & Replace(Trim(Platform.SelectedItem.Text), "'", "''") & "'"
			If Not IsNothing(Database.SelectedItem) Then ColumnValues3(14) = "DB = '" & Replace(Trim(Database.SelectedItem.Text), "'", "''") & "'"
			ColumnValues3(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
			ColumnValues3(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
			ColumnValues3(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
			If Not IsNothing(AssignedTo.SelectedItem) Then ColumnValues3(19) = "AssignedTo = '" & Replace(Trim(AssignedTo.SelectedItem.Text), "'", "''") & "'"
			If Not IsNothing(AssignedToGroup.SelectedItem) Then ColumnValues3(20) = "AssignedToGroup = '" & Replace(Trim(AssignedToGroup.SelectedItem.Text), "'", "''") & "'"
			ColumnValues3(21) = "CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "'"
			ColumnValues3(22) = "Site = '" & Replace(LDAPSite.Text, "'", "''") & "'"
			ColumnValues3(23) = "Department = '" & Replace(LDAPDepartment.Text, "'", "''") & "'"
			ColumnValues3(24) = "BusinessUnit = '" & Replace(BusinessUnit.Text, "'", "''") & "'"
			ColumnValues3(25) = "Organization = '" & Replace(Organization.Text, "'", "''") & "'"
			' A single timestamp serves the modify stamp and, for a new requisition, the start and
			' create stamps as well. For a new requisition the StartDate field on the form is not
			' used.
			Dim dtNow As Date = Now()
			TimeString = Year(dtNow) & "-" & Month(dtNow) _
			& "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " _
			& Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
			ColumnValues3(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
			ColumnValues3(48) = "LastModifiedDate = '" & Trim(TimeString) & "'"
			LastModifiedDate = Session("LoginID")
			If Trim(IncidentID.Text) = "" Then
				ColumnValues3(16) = "StartDate = '" & Trim(TimeString) & "'"
				ColumnValues3(45) = "CreateDate = '" & Trim(TimeString) & "'"
				ColumnValues3(46) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

				objBizCommand = CreateObject("EasyAccess.biz")
				NewRecordID = objBizCommand.EASave( _
				"Requisition", "RequisitionID", _
				ColumnValues3, Session("LoginType"), Session("LoginID"), Session.SessionID)
				objBizCommand = Nothing

				' Only the label is refreshed here. The shared tail below sets the button caption
				' for every branch.
				IncidentID.Text = NewRecordID
				IncidentLabel.Text = Application.Item(Session("Language") & " Request") & " " & NewRecordID
			Else
				AttributeID = "RequisitionID = " & CLng(IncidentID.Text)
				tmpRecordID = IncidentID.Text
				objBizCommand = CreateObject("EasyAccess.biz")
				NewRecordID = objBizCommand.EAUpdate( _
				tmpRecordID, "Requisition", AttributeID, LastModifiedDate, ColumnValues3, Session("LoginType"), Session("LoginID"), Session.SessionID)
				objBizCommand = Nothing
			End If

			Dim RecordID As Object = IncidentID.Text
			CreateDate = Session("LoginID")

			objBizCommand = CreateObject("EasyAccess.biz")
			' The notification result is discarded. Only the approvals and attribute linking
			' follow, since Requisitions have no SLA, task or auto-assign steps here.
			objBizCommand.CheckNotificationCriteria( _
			RecordID, CreateDate, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
			objBizCommand = Nothing

			objBizCommand = CreateObject("EasyAccess.biz")
			NewRecordID = objBizCommand.checkPreDefinedApprovals( _
			RecordID, "Requisition", CreateDate, Session("LoginType"), Session("LoginID"), Session.SessionID)
			objBizCommand = Nothing

			objBizCommand = CreateObject("BizClass.NET")
			' Links this agent's unattached Requisition attributes to the saved record, using the
			' ID converted with CLng.
			NewRecordID = objBizCommand.EASQL( _
			"Update Attribute set EAModuleID = " & CLng(RecordID) & " Where EAModuleID = 0 and AgentID = '" & _
			Replace(Session("LoginID"), "'", "''") & "' and EAModule = 'Requisition'", _
			 Session("LoginType"), Session("LoginID"), Session.SessionID)
			objBizCommand = Nothing
		End If

		' This shared tail runs after whichever branch handled the request type, or after none if
		' the type matches no branch. It clears the dirty state, enables work logs and
		' attachments, and stores the current ID in both lock keys. The keys are set before
		' ClearIncident is called.
		ClearDirtyData()
		SaveIncident.Text = Application.Item(Session("Language") & " Modify Request")
		Worklogs.Enabled = True
		Attach.Enabled = True
		Session.Remove("RecordLockServiceRequestIDTryAndGetLock")
		Session.Add("RecordLockServiceRequestIDTryAndGetLock", IncidentID.Text)
		Session.Remove("RecordLockServiceRequestID")
		Session.Add("RecordLockServiceRequestID", IncidentID.Text)

		ClearIncident()

		' Reaching this line means every branch finished without exiting early. Any earlier
		' warning text in ErrorMessage is replaced by the confirmation.
		ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Thank you. Your Service Request has been submitted for processing. " & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</" & "script>"

ErrorCatch:
		' On the success path Err.Number is 0 and nothing is shown. ThreadAbortException is
		' skipped, so a Response.Redirect is not reported as an error.
		If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
	End Sub


End Class
