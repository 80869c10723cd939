Partial Public Class SoftwareLicense
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the Save button: it validates the form, builds an array of "Column = value" text
    ''' pieces, and then inserts or updates the IndividualLicense record through a late-bound
    ''' "EasyAccess.biz" object. It then runs the notification and SLA checks for that record,
    ''' stores the record ID as the session lock key, and redirects back to this page. Whether the
    ''' record is new or existing depends only on whether DBID is blank.
    ''' </summary>
    Private Sub SaveLicense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveLicense.Click
        ' The error trap is set only when the session's Tracing value is "False". In that case,
        ' any runtime error below jumps to ErrorHandler. Otherwise, errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim License As Object
        Dim LicenseRegistrationID As Long
        Dim MyRequestedRender As Boolean
        Dim EmployeeID As String
        Dim UpdateResult As Object
        Dim DateTimeStamp As String
        ' A missing LoggedIn value ends the session and redirects to the login page. The
        ' one-argument Redirect ends the request, so nothing below runs.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Each validation failure writes a script block into ErrorMessage and exits before
        ' anything is saved. The message text is read from Application under a key made of the
        ' session language, a space, and the English sentence.
        If Trim(LicenseName.Text) = "" Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please specify the License Name.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        ' Any "." or "," rejects the quantity, even when the text is numeric, so "3.0" and "1,000"
        ' both fail. Blank is allowed, and "12" passes.
        If InStr(Quantity.Text, ".") > 0 Or InStr(Quantity.Text, ",") > 0 Or (Trim(Quantity.Text) <> "" And Not IsNumeric(Quantity.Text)) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Quantity is not an Integer. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        ' This pattern repeats for all seven date boxes. Blank text is accepted, and only
        ' non-blank text that IsDate cannot parse is rejected.
        If Not IsDate(PurchaseDate.Text) And Trim(PurchaseDate.Text).Length <> 0 And Not IsNothing(PurchaseDate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Purchase Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        If Not IsDate(ReceiveDate.Text) And Trim(ReceiveDate.Text).Length <> 0 And Not IsNothing(ReceiveDate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Receive Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        If Not IsDate(InstallDate.Text) And Trim(InstallDate.Text).Length <> 0 And Not IsNothing(InstallDate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Install Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        If Not IsDate(ExpiryDate.Text) And Trim(ExpiryDate.Text).Length <> 0 And Not IsNothing(ExpiryDate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Expiry Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        If Not IsDate(UpgradeDate.Text) And Trim(UpgradeDate.Text).Length <> 0 And Not IsNothing(UpgradeDate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Upgrade Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        If Not IsDate(AuditDate.Text) And Trim(AuditDate.Text).Length <> 0 And Not IsNothing(AuditDate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        If Not IsDate(LastUpdate.Text) And Trim(LastUpdate.Text).Length <> 0 And Not IsNothing(LastUpdate.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Last Update date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        ' Unlike Quantity, Cost may carry decimals. It only has to be blank or numeric.
        If Trim(Cost.Text) <> "" And Not IsNumeric(Cost.Text) Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Cost is not a number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        ' There are 256 slots, but only indexes 0 to 21 are filled here, and unset slots stay
        ' Nothing. The slot layout differs by branch: inserts put CreateDate at 17, Submitter at
        ' 20 and LastModifiedBy at 21. Updates leave 17 empty and put LastModifiedBy at 20.
        Dim Fields(255) As Object
        Dim Rst As New ADODB.Recordset
        ' Text values are trimmed, their single quotes are doubled, and the result is wrapped in
        ' quotes, so it's becomes 'it''s'. Blank text becomes an empty quoted string, not NULL.
        If Trim(LicenseName.Text).Length <> 0 Then Fields(0) = "LicenseName = '" & Replace(Trim(LicenseName.Text), "'", "''") & "'" Else Fields(0) = "LicenseName = ''"
        ' Drop-down slots are written only when an item is selected. With no selection, slot 1
        ' stays Nothing.
        If Not IsNothing(LicenseType.SelectedItem) Then
            If Trim(LicenseType.SelectedItem.Text).Length <> 0 Then Fields(1) = "LicenseType = '" & Replace(Trim(LicenseType.SelectedItem.Text), "'", "''") & "'" Else Fields(1) = "LicenseType = ''"
        End If
        If Trim(LicenseKey.Text).Length <> 0 Then Fields(2) = "LicenseKey = '" & Replace(Trim(LicenseKey.Text), "'", "''") & "'" Else Fields(2) = "LicenseKey = ''"
        ' Quantity is written unquoted, because validation has already limited it to whole
        ' numbers. Blank becomes Null.
        If Trim(Quantity.Text).Length <> 0 Then Fields(3) = "Quantity = " & Replace(Trim(Quantity.Text), "'", "''") Else Fields(3) = "Quantity = Null"
        If Trim(Description.Text).Length <> 0 Then Fields(4) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'" Else Fields(4) = "Description = ''"
        ' Commas become dots, so "12,50" is written as Cost = 12.50. Blank becomes NULL.
        If Trim(Cost.Text).Length <> 0 Then Fields(5) = "Cost = " & Replace(Trim(Cost.Text), ",", ".") Else Fields(5) = "Cost = NULL"
        If Not IsNothing(Asset.SelectedItem) Then
            ' The ID comes from the item's Value parsed as Long, while the choice between a value
            ' and NULL depends on the item's Text. A non-numeric Value makes Long.Parse throw.
            If Trim(Asset.SelectedItem.Text).Length <> 0 Then Fields(6) = "AssetID = " & Long.Parse(Trim(Asset.SelectedItem.Value)) Else Fields(6) = "AssetID = NULL"
        End If
        If Not IsNothing(Asset.SelectedItem) Then
            ' The stored name is the visible item text, kept alongside the ID taken from the same
            ' selected item.
            If Trim(Asset.SelectedItem.Text).Length <> 0 Then Fields(7) = "AssetName = '" & Replace(Trim(Asset.SelectedItem.Text), "'", "''") & "'" Else Fields(7) = "AssetName = NULL"
        End If
        If Not IsNothing(Component.SelectedItem) Then
            ' Component follows the same rules as Asset: the ID in slot 8 comes from Value, and
            ' the name in slot 9 comes from Text.
            If Trim(Component.SelectedItem.Text).Length <> 0 Then Fields(8) = "ComponentID = " & Long.Parse(Trim(Component.SelectedItem.Value)) Else Fields(8) = "ComponentID = NULL"
        End If
        If Not IsNothing(Component.SelectedItem) Then
            If Trim(Component.SelectedItem.Text).Length <> 0 Then Fields(9) = "ComponentName = '" & Replace(Trim(Component.SelectedItem.Text), "'", "''") & "'" Else Fields(9) = "ComponentName = NULL"
        End If
        ' Year, Month and the other part functions each convert the text to a date on their own.
        ' The parts are joined without zero padding, so month 3, day 5 at 14:07:09 yields "-3-5
        ' 14:7:9" after the year.
        If Trim(PurchaseDate.Text).Length <> 0 And IsDate(PurchaseDate.Text) Then
            Dim DateString() As String = {Year(PurchaseDate.Text), "-", Month(PurchaseDate.Text), "-", Day(PurchaseDate.Text), " ", Hour(PurchaseDate.Text), ":", Minute(PurchaseDate.Text), ":", Second(PurchaseDate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(10) = "PurchaseDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(10) = "PurchaseDate = NULL"
        End If
        ' This repeats the same conversion for ReceiveDate. A blank or unparseable value is stored
        ' as NULL.
        If Trim(ReceiveDate.Text).Length <> 0 And IsDate(ReceiveDate.Text) Then
            Dim DateString() As String = {Year(ReceiveDate.Text), "-", Month(ReceiveDate.Text), "-", Day(ReceiveDate.Text), " ", Hour(ReceiveDate.Text), ":", Minute(ReceiveDate.Text), ":", Second(ReceiveDate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(11) = "ReceiveDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(11) = "ReceiveDate = NULL"
        End If
        If Trim(InstallDate.Text).Length <> 0 And IsDate(InstallDate.Text) Then
            Dim DateString() As String = {Year(InstallDate.Text), "-", Month(InstallDate.Text), "-", Day(InstallDate.Text), " ", Hour(InstallDate.Text), ":", Minute(InstallDate.Text), ":", Second(InstallDate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(12) = "InstallDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(12) = "InstallDate = NULL"
        End If
        If Trim(ExpiryDate.Text).Length <> 0 And IsDate(ExpiryDate.Text) Then
            Dim DateString() As String = {Year(ExpiryDate.Text), "-", Month(ExpiryDate.Text), "-", Day(ExpiryDate.Text), " ", Hour(ExpiryDate.Text), ":", Minute(ExpiryDate.Text), ":", Second(ExpiryDate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(13) = "ExpiryDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(13) = "ExpiryDate = NULL"
        End If
        If Trim(UpgradeDate.Text).Length <> 0 And IsDate(UpgradeDate.Text) Then
            Dim DateString() As String = {Year(UpgradeDate.Text), "-", Month(UpgradeDate.Text), "-", Day(UpgradeDate.Text), " ", Hour(UpgradeDate.Text), ":", Minute(UpgradeDate.Text), ":", Second(UpgradeDate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(14) = "UpgradeDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(14) = "UpgradeDate = NULL"
        End If
        If Trim(AuditDate.Text).Length <> 0 And IsDate(AuditDate.Text) Then
            Dim DateString() As String = {Year(AuditDate.Text), "-", Month(AuditDate.Text), "-", Day(AuditDate.Text), " ", Hour(AuditDate.Text), ":", Minute(AuditDate.Text), ":", Second(AuditDate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(15) = "AuditDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(15) = "AuditDate = NULL"
        End If
        If Trim(LastUpdate.Text).Length <> 0 And IsDate(LastUpdate.Text) Then
            Dim DateString() As String = {Year(LastUpdate.Text), "-", Month(LastUpdate.Text), "-", Day(LastUpdate.Text), " ", Hour(LastUpdate.Text), ":", Minute(LastUpdate.Text), ":", Second(LastUpdate.Text)}
            DateTimeStamp = String.Concat(DateString)
            Fields(16) = "LastUpdate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(16) = "LastUpdate = NULL"
        End If
        ' CreateDate is set only when inserting, that is, when DBID is blank. It uses the server's
        ' current time formatted the same way as the form dates.
        If DBID.Text = "" Then
            If Trim(Now).Length <> 0 And IsDate(Now) Then
                DateTimeStamp = ""
                Dim dtNow As Date = Now
                Dim DateString() As String = {Year(dtNow), "-", Month(dtNow), "-", Day(dtNow), " ", Hour(dtNow), ":", Minute(dtNow), ":", Second(dtNow)}
                DateTimeStamp = String.Concat(DateString)
                Fields(17) = "CreateDate = '" & Trim(DateTimeStamp) & "'"
            Else
                Fields(17) = "CreateDate = NULL"
            End If
        End If
        ' LastModifiedDate is stamped on every save, whether inserting or updating.
        If Trim(Now).Length <> 0 And IsDate(Now) Then
            DateTimeStamp = ""
            Dim dtNow As Date = Now
            Dim DateString() As String = {Year(dtNow), "-", Month(dtNow), "-", Day(dtNow), " ", Hour(dtNow), ":", Minute(dtNow), ":", Second(dtNow)}
            DateTimeStamp = String.Concat(DateString)
            Fields(18) = "LastModifiedDate = '" & Trim(DateTimeStamp) & "'"
        Else
            Fields(18) = "LastModifiedDate = NULL"
        End If
        ' SoftwareID is stored as quoted text, even though its name suggests an ID.
        If Trim(SoftwareID.Text).Length <> 0 Then Fields(19) = "SoftwareID = '" & Replace(Trim(SoftwareID.Text), "'", "''") & "'" Else Fields(19) = "SoftwareID = ''"
        ' The login ID is read once here and written into the audit columns of both branches.
        Dim LoginID As String = Session("LoginID")
        If DBID.Text = "" Then
            ' For inserts, both Submitter and LastModifiedBy are the current login.
            Fields(20) = "Submitter = '" & Replace(Trim(LoginID), "'", "''") & "'"
            Fields(21) = "LastModifiedBy = '" & Replace(Trim(LoginID), "'", "''") & "'"
            License = CreateObject("EasyAccess.biz")
            ' EASave receives the table name, the key column name, the field pieces and the
            ' session's login details. Its return value is treated as the new record's ID.
            LicenseRegistrationID = License.EASave("IndividualLicense", "IndividualLicenseID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Writing the ID into DBID makes the steps below, and the next postback, treat the
            ' record as existing.
            DBID.Text = LicenseRegistrationID
            License = Nothing
            ' Remove followed by Add replaces any earlier lock value with the new ID.
            Session.Remove("RecordLockIndividualLicenseID")
            Session.Add("RecordLockIndividualLicenseID", LicenseRegistrationID)
        Else
            Dim DateTimeUpdate As String
            ' For updates, only LastModifiedBy is written, and Submitter is left as it was.
            Fields(20) = "LastModifiedBy = '" & Replace(Trim(LoginID), "'", "''") & "'"
            ' DBID must hold a whole number, or Long.Parse throws. For example, "42" yields the
            ' criterion "IndividualLicenseID = 42".
            Dim RecordID As Long = Long.Parse(Trim(DBID.Text))
            DateTimeUpdate = ("IndividualLicenseID = " & RecordID)
            ' The login ID is passed with its single quotes doubled, as the text fields are.
            EmployeeID = Replace(Session("LoginID"), "'", "''")
            Dim ID As Object = DBID.Text
            License = CreateObject("EasyAccess.biz")
            ' EAUpdate receives the raw DBID text, the table name, the key criterion, the escaped
            ' login and the same Fields array.
            UpdateResult = License.EAUpdate(ID, "IndividualLicense", DateTimeUpdate, EmployeeID, Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            License = Nothing
        End If
        Dim MyLicenseID As Object
        Dim MyCheckLicenseCriteria As Boolean
        Dim myLoginID As String
        Dim MyNotificationResult As Object
        ' By this point DBID holds the record ID in both branches, so the checks below apply to
        ' the record just saved.
        MyLicenseID = DBID.Text
        myLoginID = Session("LoginID")
        MyNotificationResult = CreateObject("EasyAccess.biz")
        ' A fresh "EasyAccess.biz" instance is created for each check and released right after its
        ' call.
        MyCheckLicenseCriteria = MyNotificationResult.CheckNotificationCriteria(MyLicenseID, myLoginID, "IndividualLicense", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyNotificationResult = Nothing
        MyNotificationResult = CreateObject("EasyAccess.biz")
        ' The SLA check uses the same record ID and table name as the notification check.
        MyRequestedRender = MyNotificationResult.checkSLA(MyLicenseID, "IndividualLicense", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyNotificationResult = Nothing
        ' The heading and button text are switched to their "Modify" wording, read from
        ' Application under the session language prefix.
        LicenseLabel.Text = Application(Session("Language") & " License") & " " & LicenseName.Text
        SaveLicense.Text = Application(Session("Language") & " Modify")
        ' The lock key is rewritten with the DBID text, which now identifies the saved record.
        Session.Remove("RecordLockIndividualLicenseID")
        Session.Add("RecordLockIndividualLicenseID", DBID.Text)
        ' Redirecting reloads the page with a fresh GET. This ends the request, so the form state
        ' posted here is not carried over.
        Response.Redirect("SoftwareLicenses.aspx")
' A trapped error lands here and leaves the method with no message and no redirect.
ErrorHandler:
    End Sub

End Class
