Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Web.Services
Imports System.Data.OleDb
Imports ADODB


Partial Class AssetSchedule
    Inherits Page

    ''' <summary>
    ''' Saves the schedule form for the asset held in the session. It checks the required fields and
    ''' date formats, then builds an array of "Column = value" SQL fragments, one slot per column. A
    ''' COM business object gets the array and inserts a new Schedule row when DBID is empty, or
    ''' updates the existing row when DBID holds an ID. New instances of the same object then run
    ''' notification and SLA checks against the saved ID. The handler then rebinds the page, stores
    ''' the ID in the session and redirects back to AssetSchedule.aspx. Errors go to CatchException
    ''' only when the Tracing session flag is "False", and any message is written to ErrorMessage as
    ''' a client-side VBScript MsgBox.
    ''' </summary>
    Private Sub SaveSchedule_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSchedule.Click
        ' With any other Tracing value no handler is installed, so a runtime error propagates
        ' instead of appearing as a message box.
        If Session("Tracing") = "False" Then
            On Error GoTo CatchException
        End If
        ' Response.Redirect ends the request by throwing ThreadAbortException, which the handler
        ' below ignores so that a redirect is not reported as an error.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oRs As Recordset
        Dim sRecords() As Object ' Will be used as RecordType Object
        Dim lRecordID, sNames, oDBID, oEasy As Object
        Dim sID, sLoginID, sNewText, sDBID As String

        '*****Check Validity***************************************************
        '**********************************************************************

        If IsNothing(ScheduleType.SelectedItem) Then
            ' Messages are read from Application state using a key made of the session language, a
            ' space and the English text, so the Language value "EN" looks up "EN Please select
            ' the Schedule Type.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Schedule Type.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(ScheduleType.SelectedItem.Text) = "" Then
            ' A selected item whose text is blank or only spaces counts the same as no selection.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Schedule Type.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        ElseIf Trim(Name.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Name of the Schedule.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else

            ' Each date check rejects only text that is not empty and that IsDate refuses, so an
            ' empty box passes here and is stored as NULL later.
            If IsNothing(ScheduledStartDate) = False Then
                If IsDate(ScheduledStartDate.Text) = False And ScheduledStartDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Scheduled Start Date is not a proper date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If IsNothing(ScheduledEndDate) = False Then
                If IsDate(ScheduledEndDate.Text) = False And ScheduledEndDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Scheduled End Date is not a proper date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If IsNothing(ActualStartDate) = False Then
                If IsDate(ActualStartDate.Text) = False And ActualStartDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual Start Date is not a proper date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If IsNothing(ActualEndDate) = False Then
                If IsDate(ActualEndDate.Text) = False And ActualEndDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual End Date is not a proper date format. Please select using the Calendar.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            Dim obj As Object

            ' The array has 256 slots (indexes 0 to 255) and only some are filled. Index 1 is
            ' never assigned, and any slot left unset stays Nothing when the array is handed to
            ' the business object.
            oRs = New Recordset
            ReDim sRecords(255)


            obj = CreateObject("EasyAccess.biz")

            '******************* Record these below in table SCHEDULE::

            If Trim(ScheduleType.SelectedItem.Text).Length Then
                sRecords(0) = "ScheduleType = '" & Replace((Trim(ScheduleType.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(0) = "ScheduleType= NULL"
            End If

            If Trim(Name.Text).Length Then
                sRecords(2) = "Name = '" & Replace((Trim(Name.Text)), "'", "''") & "'"
            Else
                sRecords(2) = "Name= NULL"
            End If

            If Trim(Description.Text).Length Then
                sRecords(3) = "Description = '" & Replace((Trim(Description.Text)), "'", "''") & "'"
            Else
                sRecords(3) = "Description= NULL"
            End If

            ' Every list from here on follows the same pattern: the trimmed item text is stored
            ' under its own column name at a fixed array index, or NULL when the text is blank.
            If Trim(ScheduleClass.SelectedItem.Text).Length Then
                sRecords(4) = "Class = '" & Replace((Trim(ScheduleClass.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(4) = "Class= NULL"
            End If

            If Trim(Type.SelectedItem.Text).Length Then
                sRecords(5) = "Type = '" & Replace((Trim(Type.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(5) = "Type= NULL"
            End If

            If Trim(Frequency.SelectedItem.Text).Length Then
                sRecords(6) = "Frequency = '" & Replace((Trim(Frequency.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(6) = "Frequency= NULL"
            End If

            If Trim(Period.Text).Length Then
                sRecords(7) = "Period = '" & Replace((Trim(Period.Text)), "'", "''") & "'"
            Else
                sRecords(7) = "Period= NULL"
            End If

            If Trim(Tier1.SelectedItem.Text).Length Then
                sRecords(8) = "Tier1 = '" & Replace((Trim(Tier1.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(8) = "Tier1= NULL"
            End If

            If Trim(Tier2.SelectedItem.Text).Length Then
                sRecords(9) = "Tier2 = '" & Replace((Trim(Tier2.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(9) = "Tier2= NULL"
            End If

            If Trim(Tier3.SelectedItem.Text).Length Then
                sRecords(10) = "Tier3 = '" & Replace((Trim(Tier3.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(10) = "Tier3= NULL"
            End If

            If Trim(Tier4.SelectedItem.Text).Length Then
                sRecords(11) = "Tier4 = '" & Replace((Trim(Tier4.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(11) = "Tier4= NULL"
            End If

            If Trim(Status.SelectedItem.Text).Length Then
                sRecords(12) = "Status = '" & Replace((Trim(Status.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(12) = "Status= NULL"
            End If

            If Trim(Company.SelectedItem.Text).Length Then
                sRecords(13) = "Company = '" & Replace((Trim(Company.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(13) = "Company= NULL"
            End If

            If Trim(BusinessUnit.SelectedItem.Text).Length Then
                sRecords(14) = "BusinessUnit = '" & Replace((Trim(BusinessUnit.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(14) = "BusinessUnit= NULL"
            End If

            If Trim(ScheduleSite.SelectedItem.Text).Length Then
                sRecords(15) = "Site = '" & Replace((Trim(ScheduleSite.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(15) = "Site= NULL"
            End If

            If Trim(Organization.SelectedItem.Text).Length Then
                sRecords(16) = "Organization = '" & Replace((Trim(Organization.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(16) = "Organization= NULL"
            End If

            If Trim(Department.SelectedItem.Text).Length Then
                sRecords(17) = "Department = '" & Replace((Trim(Department.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(17) = "Department= NULL"
            End If

            If Trim(AssignedTo.SelectedItem.Text).Length Then
                sRecords(18) = "AssignedTo = '" & Replace((Trim(AssignedTo.SelectedItem.Text)), "'", "''") & "'"
            Else
                sRecords(18) = "AssignedTo= NULL"
            End If

            ' The date is rebuilt from its parts as year-month-day hour:minute:second without zero
            ' padding, so a time of 9:07 gives "9:7:0". This fixed order avoids depending on the
            ' culture that was used to parse the text.
            If Trim(ScheduledStartDate.Text).Length <> 0 And IsDate(ScheduledStartDate.Text) = True Then

                sNewText = CStr(DateAndTime.Year(ScheduledStartDate.Text)) & "-" & CStr(DateAndTime.Month(ScheduledStartDate.Text)) & "-" & CStr(DateAndTime.Day(ScheduledStartDate.Text)) & " " & CStr(DateAndTime.Hour(ScheduledStartDate.Text)) & ":" & CStr(DateAndTime.Minute(ScheduledStartDate.Text)) & ":" & CStr(DateAndTime.Second(ScheduledStartDate.Text))
                sRecords(19) = "ScheduledStartDate = '" & Trim(sNewText) & "'"
            Else
                sRecords(19) = "ScheduledStartDate= NULL"
            End If

            If Trim(ScheduledEndDate.Text).Length <> 0 And IsDate(ScheduledEndDate.Text) = True Then

                sNewText = CStr(DateAndTime.Year(ScheduledEndDate.Text)) & "-" & CStr(DateAndTime.Month(ScheduledEndDate.Text)) & "-" & CStr(DateAndTime.Day(ScheduledEndDate.Text)) & " " & CStr(DateAndTime.Hour(ScheduledEndDate.Text)) & ":" & CStr(DateAndTime.Minute(ScheduledEndDate.Text)) & ":" & CStr(DateAndTime.Second(ScheduledEndDate.Text))
                sRecords(20) = "ScheduledEndDate = '" & Trim(sNewText) & "'"
            Else
                sRecords(20) = "ScheduledEndDate= NULL"
            End If
            ' When both dates are valid, the duration is recalculated in whole hours and replaces
            ' whatever the user typed. DateDiff with "h" counts hour boundaries crossed, so 9:50
            ' to 10:10 gives 1. If either date is missing, the typed duration is kept.
            If IsNothing(ScheduledStartDate.Text) = False And IsNothing(ScheduledEndDate.Text) = False And IsDate(ScheduledStartDate.Text) = True And IsDate(ScheduledEndDate.Text) = True Then
                ScheduledDuration.Text = DateDiff("h", ScheduledStartDate.Text, ScheduledEndDate.Text)
            End If
            ' A comma is turned into a dot before both the numeric check and storage, so "1,5" is
            ' written unquoted as 1.5.
            If Trim(ScheduledDuration.Text).Length <> 0 And IsNumeric(Replace((Trim(ScheduledDuration.Text)), ",", ".")) Then
                sRecords(21) = "ScheduledDuration = " & Replace((Trim(ScheduledDuration.Text)), ",", ".")
            Else
                sRecords(21) = "ScheduledDuration= NULL"
            End If

            If Trim(ActualStartDate.Text).Length <> 0 And IsDate(ActualStartDate.Text) = True Then

                sNewText = CStr(DateAndTime.Year(ActualStartDate.Text)) & "-" & CStr(DateAndTime.Month(ActualStartDate.Text)) & "-" & CStr(DateAndTime.Day(ActualStartDate.Text)) & " " & CStr(DateAndTime.Hour(ActualStartDate.Text)) & ":" & CStr(DateAndTime.Minute(ActualStartDate.Text)) & ":" & CStr(DateAndTime.Second(ActualStartDate.Text))
                sRecords(22) = "ActualStartDate = '" & Trim(sNewText) & "'"
            Else
                sRecords(22) = "ActualStartDate= NULL"
            End If

            If Trim(ActualEndDate.Text).Length <> 0 And IsDate(ActualEndDate.Text) = True Then

                sNewText = CStr(DateAndTime.Year(ActualEndDate.Text)) & "-" & CStr(DateAndTime.Month(ActualEndDate.Text)) & "-" & CStr(DateAndTime.Day(ActualEndDate.Text)) & " " & CStr(DateAndTime.Hour(ActualEndDate.Text)) & ":" & CStr(DateAndTime.Minute(ActualEndDate.Text)) & ":" & CStr(DateAndTime.Second(ActualEndDate.Text))
                sRecords(23) = "ActualEndDate = '" & Trim(sNewText) & "'"
            Else
                sRecords(23) = "ActualEndDate= NULL"
            End If
            ' Follows the same recalculation rule as the scheduled duration, using the actual
            ' start and end dates.
            If IsNothing(ActualStartDate.Text) = False And IsNothing(ActualEndDate.Text) = False And IsDate(ActualStartDate.Text) = True And IsDate(ActualEndDate.Text) = True Then
                ActualDuration.Text = DateDiff("h", ActualStartDate.Text, ActualEndDate.Text)
            End If
            If Trim(ActualDuration.Text).Length <> 0 And IsNumeric(Replace((Trim(ActualDuration.Text)), ",", ".")) Then
                sRecords(24) = "ActualDuration = " & Replace((Trim(ActualDuration.Text)), ",", ".")
            Else
                sRecords(24) = "ActualDuration=NULL"
            End If

            ' LastModifiedBy is set only when LoginID is non-empty; otherwise slot 25 stays
            ' Nothing.
            If Trim(Session("LoginID")).Length Then
                sRecords(25) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            sNewText = ""

            ' Now is read once, so on an insert LastModifiedDate and CreateDate carry the same
            ' timestamp.
            Dim dtNow As Date = Now
            sNewText = CStr(DateAndTime.Year(dtNow)) & "-" & CStr(DateAndTime.Month(dtNow)) & "-" & CStr(DateAndTime.Day(dtNow)) & " " & CStr(DateAndTime.Hour(dtNow)) & ":" & CStr(DateAndTime.Minute(dtNow)) & ":" & CStr(DateAndTime.Second(dtNow))
            sRecords(26) = "LastModifiedDate = '" & Trim(sNewText) & "'"


            ' These two fragments link the schedule to its parent record: the module name is fixed
            ' to Asset, and the ID comes from the asset currently held under RecordLockAssetID.
            sRecords(27) = "EAModule = 'Asset'"


            ' The asset ID is written without quotes, so it must be numeric text for the fragment
            ' to be a valid value.
            sRecords(28) = "EAModuleID = " & Trim(Replace((Session("RecordLockAssetID")), "'", "''"))

            ' An empty DBID means the schedule has not been saved yet. Submitter and CreateDate
            ' are filled only on this path, so an update never overwrites them.
            If DBID.Text = "" Then

                If Trim(Session("LoginID")).Length Then
                    sRecords(29) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If

                sNewText = ""
                sNewText = CStr(DateAndTime.Year(dtNow)) & "-" & CStr(DateAndTime.Month(dtNow)) & "-" & CStr(DateAndTime.Day(dtNow)) & " " & CStr(DateAndTime.Hour(dtNow)) & ":" & CStr(DateAndTime.Minute(dtNow)) & ":" & CStr(DateAndTime.Second(dtNow))
                sRecords(30) = "CreateDate = '" & Trim(sNewText) & "'"


                oEasy = CreateObject("EasyAccess.biz")

                ' EASave receives the table name, the key column, the fragment array and the
                ' session identity. Its return value goes into DBID, so the checks below and later
                ' postbacks treat the record as existing.
                lRecordID = oEasy.EASave("Schedule", "ScheduleID", sRecords, Session("LoginType"), Session("LoginID"), Session.SessionID)

                DBID.Text = lRecordID

            Else
                Dim lScheduleID As Long
                ' A DBID that does not parse as a Long ends the handler with no message and
                ' nothing written.
                If Not Long.TryParse(Trim(DBID.Text), lScheduleID) Then
                    Exit Sub
                End If
                sID = "ScheduleID = " & CStr(lScheduleID)
                sLoginID = Session("LoginID")
                sDBID = CStr(lScheduleID)
                oEasy = CreateObject("EasyAccess.biz")
                ' The key is passed twice: once as the criteria text "ScheduleID = n" and once as
                ' the bare ID string.
                lRecordID = oEasy.EAUpdate(sDBID, "Schedule", sID, sLoginID, sRecords, Session("LoginType"), Session("LoginID"), Session.SessionID)


            End If

            ' On either path DBID.Text now holds the saved record's ID, and both follow-up checks
            ' below are keyed on it.
            sLoginID = Session("LoginID")
            oDBID = DBID.Text
            ' A separate business-object instance is created for each call, and each reference is
            ' released after use.
            obj = CreateObject("EasyAccess.biz")
            sNames = obj.CheckNotificationCriteria(oDBID, sLoginID, "Schedule", Session("LoginType"), Session("LoginID"), Session.SessionID)

            obj = Nothing

            obj = CreateObject("EasyAccess.biz")
            lRecordID = obj.checkSLA(oDBID, "Schedule", Session("LoginType"), Session("LoginID"), Session.SessionID)

            obj = Nothing
            oEasy = Nothing


            ' Rebinds the page controls from the stored data after the write.
            BindData()

            ' Removing the key and then adding it replaces the stored value, keeping the saved
            ' schedule ID in the session across the redirect below.
            Session.Remove("RecordLockAssetScheduleID")
            Session.Add("RecordLockAssetScheduleID", DBID.Text)

            ' The caption uses the same language-prefixed Application lookup as the messages.
            SaveSchedule.Text = Application.Item(Session("Language") & " Modify")
            ' The redirect throws ThreadAbortException. With the handler active, control jumps to
            ' CatchException, where that exception type is skipped.
            Response.Redirect("AssetSchedule.aspx")

        End If

        ' This keeps the normal path from falling through into the handler code below.
        Exit Sub

CatchException:
        ' Double quotes in the error text are doubled and line breaks are replaced with spaces, so
        ' the message stays a single valid VBScript string literal inside the script tag.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", """"""), vbCrLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub



End Class
