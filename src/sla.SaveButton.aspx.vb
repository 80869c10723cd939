Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Partial Public Class sla
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the save button by validating every field in a fixed order, building the column
    ''' assignments for the SLA row, then inserting or updating through the EasyAccess.biz COM
    ''' object and switching the page to edit mode. Only the first failing check is reported: each
    ''' one writes its message, moves focus to the offending control and returns before any data is
    ''' built or sent.
    ''' </summary>
    Private Sub SaveSLA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSLA.Click
        ' The handler is installed only when the session value equals "False"; when it is missing
        ' or has any other value, runtime errors escape this method instead of jumping to
        ' sla_error.
        If Session("Tracing") = "False" Then On Error GoTo sla_error 'dont want error trapping on

        'Validation
        If Trim(Name.Text) = "" Then
            ' Each message is a client-side VBScript MsgBox block. Its text is looked up in
            ' Application state under the session language followed by the English sentence, so a
            ' language value of "X" reads the key "X Please enter the SLA Name.". The box title
            ' comes from Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the SLA Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Name)
            Exit Sub
        End If

        If Trim(StartCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Start Criteria.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartCriteria)
            Exit Sub
        End If

        If Trim(EndCriteria.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the End Criteria.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndCriteria)
            Exit Sub
        End If

        ' An empty box fails IsNumeric as well, so a value is required here, and values(2) below
        ' is therefore always filled.
        If Not IsNumeric(Measurement.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Numeric value for the Measurement.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Measurement)
            Exit Sub
        End If

        ' An entry whose text is a single space counts as no selection; the provider and receiver
        ' lists below use the same convention.
        If EAModule.SelectedItem Is Nothing OrElse EAModule.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Module for this Service Level Agreement.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EAModule)
            Exit Sub
        End If

        'Run SQL Syntax check by calling function
        If CheckCriteria(EAModule.SelectedItem.Text, StartCriteria.Text) = False Then
            ' These syntax checks run after the module check because they read
            ' EAModule.SelectedItem.Text, which that check guarantees is not Nothing. Both
            ' criteria are tested against the selected module's text.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Criteria is invalid syntax. Please use valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartCriteria)
            Exit Sub
        End If

        'Run SQL Syntax check by calling function
        If CheckCriteria(EAModule.SelectedItem.Text, EndCriteria.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Criteria is invalid syntax. Please use valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndCriteria)
            Exit Sub
        End If

        ' Only the first two characters, the presence of a colon and the last two characters are
        ' examined. "09:00" passes: "09" is numeric and at most 23, a colon is present, and "00"
        ' is numeric and at most 59. "9:00" fails on the hours because "9:" is not numeric.
        If Trim(StartTime.Text) = "" Then 'no start time
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the SLA Start Time.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartTime)
            Exit Sub
        ElseIf Not IsNumeric(Left(StartTime.Text, 2)) Then 'has hours part
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA Start Time Hours are not valid. Please enter in a 24 hour format, example 09:00. Please include the preceeding 0.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartTime)
            Exit Sub
        ElseIf CInt(Left(StartTime.Text, 2)) > 23 Then 'hours correct 0-23
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA Start Time Hours are not valid. Please enter in a 24 hour format, example 09:00. Please include the preceeding 0.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartTime)
            Exit Sub
        ElseIf InStr(1, StartTime.Text, ":") <= 0 Then 'has  : char
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA Start Time Hours are not valid. Please enter in a 24 hour format, example 09:00. Please include the preceeding 0.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartTime)
            Exit Sub
        ElseIf Not IsNumeric(Right(StartTime.Text, 2)) Then 'has minutes part
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA Start Time Minutes are not valid. Please enter in a 24 hour format, example 09:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartTime)
            Exit Sub
        ElseIf CInt(Right(StartTime.Text, 2)) > 59 Then 'minutes correct 0-59
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA Start Time Minutes are not valid. Please enter in a 24 hour format, example 09:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(StartTime)
            Exit Sub
        End If

        ' Same sequence of checks as the start time, applied to the end time.
        If Trim(EndTime.Text) = "" Then 'no end time
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the SLA End Time.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        ElseIf Not IsNumeric(Left(EndTime.Text, 2)) Then 'has hours part
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA End Time Hours are not valid. Please enter in a 24 hour format, example 17:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        ElseIf CInt(Left(EndTime.Text, 2)) > 23 Then 'hours correct 0-23
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA End Time Hours are not valid. Please enter in a 24 hour format, example 17:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        ElseIf InStr(1, EndTime.Text, ":") <= 0 Then 'has  : char
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA End Time is not valid. Please enter in a 24 hour format, example 17:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        ElseIf Not IsNumeric(Right(EndTime.Text, 2)) Then 'has minutes part
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA End Time Minutes are not valid. Please enter in a 24 hour format, example 17:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        ElseIf CDbl(Right(EndTime.Text, 2)) > 59 Then 'minutes correct 0-59
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA End Time Minutes are not valid. Please enter in a 24 hour format, example 17:00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        End If

        ' The dates are optional. A blank box passes here and is saved as NULL further down, while
        ' any text that is present must parse as a date.
        If Trim(SLAStartDate.Text) <> "" Then
            If Not IsDate(SLAStartDate.Text) Then 'invalid start date
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA Start Date is not a valid date. Please specify a Date and Time.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(SLAStartDate)
                Exit Sub
            End If
        End If

        If Trim(SLAEndDate.Text) <> "" Then
            If Not IsDate(SLAEndDate.Text) Then 'invalid end date
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The SLA End Date is not a valid date. Please specify a Date and Time.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(SLAEndDate)
                Exit Sub
            End If
        End If


        ' At least one of the seven weekday boxes must be ticked.
        If Monday.Checked = False And Tuesday.Checked = False And Wednesday.Checked = False And Thursday.Checked = False And Friday.Checked = False And Saturday.Checked = False And Sunday.Checked = False Then 'nothing is selected
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select at least one week day for this Service Level Agreement.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EndTime)
            Exit Sub
        End If


        ' ReDim values(255) gives 256 slots, indexes 0 to 255. This method fills slots 0 through
        ' 28, each with a "Column = literal" fragment, and leaves the rest Nothing.
        Dim values As Object()
        ReDim values(255)

        ' Single quotes are doubled so the text stays inside the SQL literal; for example, O'Brien
        ' becomes 'O''Brien'.
        values(0) = "SLAStartCriteria = '" & Replace(StartCriteria.Text, "'", "''") & "'"

        ' The earlier checks reject blank criteria, name and times, so the else branches that
        ' store '' for those fields are not reached from this handler.
        If Not IsNothing(EndCriteria.Text) And EndCriteria.Text <> "" Then
            values(1) = "SLAEndCriteria = '" & Replace(EndCriteria.Text, "'", "''") & "'"
        Else
            values(1) = "SLAEndCriteria = ''"
        End If

        If Measurement.Text <> "" And Not IsNothing(Measurement.Text) Then
            ' CDec parses using the current culture, and the invariant ToString always writes "."
            ' as the decimal separator. Under a culture with a comma separator, "2,5" is stored as
            ' SLAMeasurement = 2.5, as an unquoted number.
            values(2) = "SLAMeasurement = " & CDec(Measurement.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        If Not IsNothing(EAModule.SelectedItem) AndAlso EAModule.SelectedItem.Text <> " " Then
            values(3) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
        Else
            values(3) = "EAModule = ''"
        End If

        If Not IsNothing(Name.Text) And Name.Text <> "" Then
            values(4) = "SLAName = '" & Replace(Name.Text, "'", "''") & "'"
        Else
            values(4) = "SLAName = ''"
        End If

        ' Index 0 stores 'TRUE'. Any other index, including -1 when nothing is selected, stores
        ' 'FALSE'; flags are kept as the strings 'TRUE'/'FALSE'.
        If Enabled.SelectedIndex = 0 Then
            values(5) = "Enabled = 'TRUE'"
        Else
            values(5) = "Enabled = 'FALSE'"
        End If

        If Not IsNothing(StartTime.Text) And StartTime.Text <> "" Then
            values(6) = "SLAStartTime = '" & Replace(StartTime.Text, "'", "''") & "'"
        Else
            values(6) = "SLAStartTime = ''"
        End If

        If Not IsNothing(EndTime.Text) And EndTime.Text <> "" Then
            values(7) = "SLAEndTime = '" & Replace(EndTime.Text, "'", "''") & "'"
        Else
            values(7) = "SLAEndTime = ''"
        End If

        ' Slots 8 to 14 hold the weekday flags, in order from Monday to Sunday.
        If Monday.Checked = True Then
            values(8) = "SLAMonday = 'TRUE'"
        Else
            values(8) = "SLAMonday = 'FALSE'"
        End If

        If Tuesday.Checked = True Then
            values(9) = "SLATuesday = 'TRUE'"
        Else
            values(9) = "SLATuesday = 'FALSE'"
        End If

        If Wednesday.Checked = True Then
            values(10) = "SLAWednesday = 'TRUE'"
        Else
            values(10) = "SLAWednesday = 'FALSE'"
        End If

        If Thursday.Checked = True Then
            values(11) = "SLAThursday = 'TRUE'"
        Else
            values(11) = "SLAThursday = 'FALSE'"
        End If

        If Friday.Checked = True Then
            values(12) = "SLAFriday = 'TRUE'"
        Else
            values(12) = "SLAFriday = 'FALSE'"
        End If

        If Saturday.Checked = True Then
            values(13) = "SLASaturday = 'TRUE'"
        Else
            values(13) = "SLASaturday = 'FALSE'"
        End If

        If Sunday.Checked = True Then
            values(14) = "SLASunday = 'TRUE'"
        Else
            values(14) = "SLASunday = 'FALSE'"
        End If

        ' Slots 15 to 26 hold the six provider fields and then the six receiver fields; no
        ' selection or a single-space entry stores an empty string.
        If Not IsNothing(ProviderCompany.SelectedItem) AndAlso ProviderCompany.SelectedItem.Text <> " " Then
            values(15) = "ProviderCompany = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "'"
        Else
            values(15) = "ProviderCompany = ''"
        End If

        If Not IsNothing(ProviderBusinessUnit.SelectedItem) AndAlso ProviderBusinessUnit.SelectedItem.Text <> " " Then
            values(16) = "ProviderBusinessUnit = '" & Replace(ProviderBusinessUnit.SelectedItem.Text, "'", "''") & "'"
        Else
            values(16) = "ProviderBusinessUnit = ''"
        End If

        If Not IsNothing(ProviderSite.SelectedItem) AndAlso ProviderSite.SelectedItem.Text <> " " Then
            values(17) = "ProviderSite = '" & Replace(ProviderSite.SelectedItem.Text, "'", "''") & "'"
        Else
            values(17) = "ProviderSite = ''"
        End If

        If Not IsNothing(ProviderOrganization.SelectedItem) AndAlso ProviderOrganization.SelectedItem.Text <> " " Then
            values(18) = "ProviderOrganization = '" & Replace(ProviderOrganization.SelectedItem.Text, "'", "''") & "'"
        Else
            values(18) = "ProviderOrganization = ''"
        End If

        If Not IsNothing(ProviderDepartment.SelectedItem) AndAlso ProviderDepartment.SelectedItem.Text <> " " Then
            values(19) = "ProviderDepartment = '" & Replace(ProviderDepartment.SelectedItem.Text, "'", "''") & "'"
        Else
            values(19) = "ProviderDepartment = ''"
        End If

        If Not IsNothing(ProviderContact.SelectedItem) AndAlso ProviderContact.SelectedItem.Text <> " " Then
            values(20) = "ProviderContact = '" & Replace(ProviderContact.SelectedItem.Text, "'", "''") & "'"
        Else
            values(20) = "ProviderContact = ''"
        End If

        If Not IsNothing(ReceiverCompany.SelectedItem) AndAlso ReceiverCompany.SelectedItem.Text <> " " Then
            values(21) = "ReceiverCompany = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "'"
        Else
            values(21) = "ReceiverCompany = ''"
        End If

        If Not IsNothing(ReceiverBusinessUnit.SelectedItem) AndAlso ReceiverBusinessUnit.SelectedItem.Text <> " " Then
            values(22) = "ReceiverBusinessUnit = '" & Replace(ReceiverBusinessUnit.SelectedItem.Text, "'", "''") & "'"
        Else
            values(22) = "ReceiverBusinessUnit = ''"
        End If

        If Not IsNothing(ReceiverSite.SelectedItem) AndAlso ReceiverSite.SelectedItem.Text <> " " Then
            values(23) = "ReceiverSite = '" & Replace(ReceiverSite.SelectedItem.Text, "'", "''") & "'"
        Else
            values(23) = "ReceiverSite = ''"
        End If

        If Not IsNothing(ReceiverOrganization.SelectedItem) AndAlso ReceiverOrganization.SelectedItem.Text <> " " Then
            values(24) = "ReceiverOrganization = '" & Replace(ReceiverOrganization.SelectedItem.Text, "'", "''") & "'"
        Else
            values(24) = "ReceiverOrganization = ''"
        End If

        If Not IsNothing(ReceiverDepartment.SelectedItem) AndAlso ReceiverDepartment.SelectedItem.Text <> " " Then
            values(25) = "ReceiverDepartment = '" & Replace(ReceiverDepartment.SelectedItem.Text, "'", "''") & "'"
        Else
            values(25) = "ReceiverDepartment = ''"
        End If

        If Not IsNothing(ReceiverContact.SelectedItem) AndAlso ReceiverContact.SelectedItem.Text <> " " Then
            values(26) = "ReceiverContact = '" & Replace(ReceiverContact.SelectedItem.Text, "'", "''") & "'"
        Else
            values(26) = "ReceiverContact = ''"
        End If

        Dim SLAStartDate1 As String
        Dim MyArgsArray() As String
        ' Each date part is read separately from the text through Year, Month, Day, Hour, Minute
        ' and Second, then joined as year-month-day hour:minute:second with no zero padding. Month
        ' 3, day 7 and 9:05:00, for instance, give "...-3-7 9:5:0". A blank box stores an unquoted
        ' NULL.
        If Not IsNothing(SLAStartDate) And Trim(SLAStartDate.Text) <> "" Then
            ReDim MyArgsArray(10)
            MyArgsArray(0) = Year(SLAStartDate.Text)
            MyArgsArray(1) = "-"
            MyArgsArray(2) = Month(SLAStartDate.Text)
            MyArgsArray(3) = "-"
            MyArgsArray(4) = Day(SLAStartDate.Text)
            MyArgsArray(5) = " "
            MyArgsArray(6) = Hour(SLAStartDate.Text)
            MyArgsArray(7) = ":"
            MyArgsArray(8) = Minute(SLAStartDate.Text)
            MyArgsArray(9) = ":"
            MyArgsArray(10) = Second(SLAStartDate.Text)
            SLAStartDate1 = String.Concat(MyArgsArray)
            values(27) = "SLAStartDate = '" & SLAStartDate1 & "'"
        Else
            values(27) = "SLAStartDate = NULL"
        End If

        ' MyArgsArray and SLAStartDate1 are reused here, so SLAStartDate1 holds the end date text
        ' from this point on.
        If Not IsNothing(SLAEndDate) And Trim(SLAEndDate.Text) <> "" Then
            ReDim MyArgsArray(10)
            MyArgsArray(0) = Year(SLAEndDate.Text)
            MyArgsArray(1) = "-"
            MyArgsArray(2) = Month(SLAEndDate.Text)
            MyArgsArray(3) = "-"
            MyArgsArray(4) = Day(SLAEndDate.Text)
            MyArgsArray(5) = " "
            MyArgsArray(6) = Hour(SLAEndDate.Text)
            MyArgsArray(7) = ":"
            MyArgsArray(8) = Minute(SLAEndDate.Text)
            MyArgsArray(9) = ":"
            MyArgsArray(10) = Second(SLAEndDate.Text)
            SLAStartDate1 = String.Concat(MyArgsArray)
            values(28) = "SLAEndDate = '" & SLAStartDate1 & "'"
        Else
            values(28) = "SLAEndDate = NULL"
        End If

        Dim MyEA As Object
        ' Created by ProgID and called late-bound, which Option Strict Off allows.
        MyEA = CreateObject("EasyAccess.biz")
        Dim myret As Object
        ' An empty dbid means the SLA has not been saved yet. EASave receives the table "SLA", the
        ' key column "SLAID", the fragments and the login details, and its return value is kept in
        ' dbid so later clicks take the update branch.
        If dbid.Text = "" Then
            myret = MyEA.EASave("SLA", "SLAID", values, Session("LoginType"), Session("LoginID"), Session.SessionID)
            dbid.Text = myret
        Else
            ' CStr(CLng(...)) reduces the stored id to plain digits, so " 42" gives the filter
            ' "SLAID = 42"; non-numeric text throws here instead.
            Dim upItem As Object = CStr(CLng(dbid.Text))
            Dim ByWho As String = Session("LoginID")
            myret = MyEA.EAupdate(upItem, "SLA", "SLAID = " & upItem, ByWho, values, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        MyEA = Nothing
        ' Runs only on the success path, because every validation failure returns earlier.
        BindData()

        ' After a save the page is in edit mode: the button caption becomes the localized
        ' "Modify", the holiday and delete controls are enabled, and Yes/No are disabled.
        SaveSLA.Text = Application.Item(Session("Language") & " Modify")
        AddHoliday.Enabled = True
        DeleteHoliday.Enabled = True
        Holiday.Enabled = True
        Description.Enabled = True

        DeleteSLA.Text = Application.Item(Session("Language") & " Delete")
        DeleteSLA.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

' The success path also falls through to this label, so Err.Number is checked first.
' ThreadAbortException is skipped because ASP.NET raises it for Response.Redirect and
' Response.End.
sla_error:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

End Class
