Option Strict Off
Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Runtime.InteropServices
Imports System.Web.Mail
Imports ADODB
Imports System.Data.SqlClient

Partial Public Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the Save button by checking permissions and input, then turning each form field into
    ''' a "Column = literal" string in an array. That array goes to a COM business object, which
    ''' either creates a record (empty DBID) or updates the one whose ID is in DBID. The handler
    ''' then updates shared timestamps, runs the notification and SLA checks and sets the
    ''' record-lock session keys before redirecting back to Software.aspx.
    ''' </summary>
    Private Sub SaveSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSoftware.Click
        ' The error handler is armed only when the session's Tracing value equals "False". In
        ' every other case runtime errors propagate normally instead of jumping to PageError.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' A missing LoggedIn value means the session has lapsed. Response.Redirect ends the
        ' request by throwing ThreadAbortException, and PageError skips that exception type so no
        ' message box is produced for it.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim EaString As String
        Dim EaBoolean As Boolean
        Dim oEASave As Object
        Dim ReturnValue As Long
        Dim LoginID As String
        Dim ForceCategorization As Object
        Dim eaRecordset As ADODB.Recordset
        Dim EARecordID As Object
        Dim EaVariant() As Object
        Dim EANewVariant
        Dim MLBoolean As Boolean

        ' An empty DBID marks a record not yet saved, so only the Create right on Asset is checked
        ' here. The Modify right for existing records is checked later, just before the update
        ' call.
        If DBID.Text = "" AndAlso CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") = False Then
            ' Message text is read from Application state under a key made of the session's
            ' language value, a space and the English sentence. The result is wrapped in a
            ' VBScript MsgBox block placed in the ErrorMessage label, so the box appears when the
            ' page renders on the client. Exit Sub leaves the form as it was so the user can
            ' correct it.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create a Software record.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Trim makes a name of only spaces count as missing.
        If Trim(SoftwareName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please specify the Software Name.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(SoftwareName)
            Exit Sub
        End If

        ' IsNumeric alone would accept values such as "1.5" or "1,000", so any decimal point or
        ' comma is rejected first. For example, "10" passes both checks, "1,000" stops here and
        ' "abc" stops at the next check.
        If InStr(Quantity.Text, ".") > 0 Or InStr(Quantity.Text, ",") > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Quantity is not an Integer. Please enter a whole Number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Quantity)
            Exit Sub
        End If
        ' IsNumeric returns False for an empty string, so a blank Quantity also ends the save
        ' here.
        If IsNumeric(Quantity.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Quantity is not a whole number.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Quantity)
            Exit Sub
        End If
        ' The date fields are optional: the message appears only when the text is non-blank and
        ' IsDate cannot parse it under the server culture. Each later date check follows the same
        ' pattern.
        If IsDate(PurchaseDate.Text) = False And Trim(PurchaseDate.Text).Length <> 0 And IsNothing(PurchaseDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Purchase Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(PurchaseDate)
            Exit Sub
        End If
        If IsDate(ReceiveDate.Text) = False And Trim(ReceiveDate.Text).Length <> 0 And IsNothing(ReceiveDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Receive Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(ReceiveDate)
            Exit Sub
        End If
        If IsDate(InstallDate.Text) = False And Trim(InstallDate.Text).Length <> 0 And IsNothing(InstallDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Install Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(InstallDate)
            Exit Sub
        End If
        If IsDate(ExpiryDate.Text) = False And Trim(ExpiryDate.Text).Length <> 0 And IsNothing(ExpiryDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Expiry Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(ExpiryDate)
            Exit Sub
        End If
        If IsDate(UpgradeDate.Text) = False And Trim(UpgradeDate.Text).Length <> 0 And IsNothing(UpgradeDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Upgrade Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(UpgradeDate)
            Exit Sub
        End If
        If IsDate(AuditDate.Text) = False And Trim(AuditDate.Text).Length <> 0 And IsNothing(AuditDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Audit Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(AuditDate)
            Exit Sub
        End If
        If IsDate(SupportRenewalDate.Text) = False And Trim(SupportRenewalDate.Text).Length <> 0 And IsNothing(SupportRenewalDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Receive Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(SupportRenewalDate)
            Exit Sub
        End If

        ' When the session setting is "Enabled", a categorization is required, meaning the
        ' selected Tier1 item must have non-blank text.
        ForceCategorization = Session("ForceCategorization")
        If ForceCategorization = "Enabled" Then
            If Trim(Tier1.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Tier1)
                Exit Sub
            End If
        End If

        ' The array has slots 0 to 255, but only slots 0 to 44 are assigned below, and slot 5 is
        ' never set. The whole array is passed to the business object, so the unassigned slots
        ' reach it as Nothing.
        ReDim EaVariant(255)
        eaRecordset = New ADODB.Recordset

        'check to see if there is a status transition allowed or not
        oEASave = CreateObject("EasyAccess.biz")
        ' The transition check runs for both new and existing records, passing the possibly empty
        ' DBID together with the selected status text. A False result stops the save before
        ' anything is written. Each call in this handler creates a fresh COM object and releases
        ' its reference by setting the variable to Nothing.
        EaBoolean = oEASave.CheckStatusTransition("Software", DBID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEASave = Nothing

        If EaBoolean = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " This is an Invalid Status Transition. Please select another Status.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If

        ' Each field becomes a ready-made SQL assignment. Single quotes are doubled so a value
        ' such as O'Brien is stored as 'O''Brien'. Blank or whitespace-only fields become an empty
        ' literal '' rather than NULL.
        If Trim(SoftwareName.Text).Length <> 0 Then
            EaVariant(0) = "SoftwareName = '" & Replace(Trim(SoftwareName.Text), "'", "''") & "'"
        Else
            EaVariant(0) = "SoftwareName = ''"
        End If
        If Trim(Quantity.Text).Length <> 0 Then
            EaVariant(1) = "Quantity = '" & Replace(Trim(Quantity.Text), "'", "''") & "'"
        Else
            EaVariant(1) = "Quantity = ''"
        End If
        ' Emptiness is tested on the status Text, but the stored value is the item's Value. The
        ' other drop-down lists in this handler store Text.
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            EaVariant(2) = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
        Else
            EaVariant(2) = "Status = ''"
        End If
        If Trim(StatusReason.SelectedItem.Text).Length <> 0 Then
            EaVariant(3) = "StatusReason = '" & Replace(Trim(StatusReason.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(3) = "StatusReason = ''"
        End If
        If Trim(Description.Text).Length <> 0 Then
            EaVariant(4) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        Else
            EaVariant(4) = "Description = ''"
        End If
        If Trim(DownloadURL.Text).Length <> 0 Then
            EaVariant(6) = "DownloadURL = '" & Replace(Trim(DownloadURL.Text), "'", "''") & "'"
        Else
            EaVariant(6) = "DownloadURL = ''"
        End If
        If Trim(Publisher.SelectedItem.Text).Length <> 0 Then
            EaVariant(7) = "Publisher = '" & Replace(Trim(Publisher.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(7) = "Publisher = ''"
        End If
        If Trim(PublisherContact.SelectedItem.Text).Length <> 0 Then
            EaVariant(8) = "PublisherContact = '" & Replace(Trim(PublisherContact.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(8) = "PublisherContact = ''"
        End If
        If Trim(Reseller.SelectedItem.Text).Length <> 0 Then
            EaVariant(9) = "Reseller = '" & Replace(Trim(Reseller.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(9) = "Reseller = ''"
        End If
        If Trim(ResellerContact.SelectedItem.Text).Length <> 0 Then
            EaVariant(10) = "ResellerContact = '" & Replace(Trim(ResellerContact.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(10) = "ResellerContact = ''"
        End If
        If Trim(Support.SelectedItem.Text).Length <> 0 Then
            EaVariant(11) = "Support = '" & Replace(Trim(Support.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(11) = "Support = ''"
        End If
        If Trim(SupportContact.SelectedItem.Text).Length <> 0 Then
            EaVariant(12) = "SupportContact = '" & Replace(Trim(SupportContact.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(12) = "SupportContact = ''"
        End If
        If Trim(SupportType.SelectedItem.Text).Length <> 0 Then
            EaVariant(13) = "SupportType = '" & Replace(Trim(SupportType.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(13) = "SupportType = ''"
        End If
        If Trim(WebSite.Text).Length <> 0 Then
            EaVariant(14) = "SupportWebSite = '" & Replace(Trim(WebSite.Text), "'", "''") & "'"
        Else
            EaVariant(14) = "SupportWebSite = ''"
        End If
        If Trim(SupportPhone.Text).Length <> 0 Then
            EaVariant(15) = "SupportPhone = '" & Replace(Trim(SupportPhone.Text), "'", "''") & "'"
        Else
            EaVariant(15) = "SupportPhone = ''"
        End If
        If Trim(SupportPassword.Text).Length <> 0 Then
            EaVariant(16) = "SupportPassword = '" & Replace(Trim(SupportPassword.Text), "'", "''") & "'"
        Else
            EaVariant(16) = "SupportPassword = ''"
        End If
        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            ' Priority is written as an unquoted number built with Val, which reads leading digits
            ' only. For example, "2 (High)" gives 2 and text without leading digits gives 0. A
            ' blank selection writes NULL instead.
            EaVariant(17) = "Priority = " & Val(Trim(Priority.SelectedItem.Text))
        Else
            EaVariant(17) = "Priority = NULL"
        End If
        If Trim(TagNumber.Text).Length <> 0 Then
            EaVariant(18) = "TagNumber = '" & Replace(Trim(TagNumber.Text), "'", "''") & "'"
        Else
            EaVariant(18) = "TagNumber = ''"
        End If
        If Trim(ModelNumber.Text).Length <> 0 Then
            EaVariant(19) = "ModelNumber = '" & Replace(Trim(ModelNumber.Text), "'", "''") & "'"
        Else
            EaVariant(19) = "ModelNumber = ''"
        End If
        If Trim(SerialNumber.Text).Length <> 0 Then
            EaVariant(20) = "SerialNumber = '" & Replace(Trim(SerialNumber.Text), "'", "''") & "'"
        Else
            EaVariant(20) = "SerialNumber = ''"
        End If
        If Trim(PartNumber.Text).Length <> 0 Then
            EaVariant(21) = "PartNumber = '" & Replace(Trim(PartNumber.Text), "'", "''") & "'"
        Else
            EaVariant(21) = "PartNumber = ''"
        End If
        ' The date literal is rebuilt from its parts as year-month-day hour:minute:second, with no
        ' zero padding. A month of 3 and a minute of 5 therefore appear as "-3-" and ":5". Text
        ' without a time part gives 0:0:0, and a blank field writes NULL.
        If Trim(PurchaseDate.Text).Length <> 0 And IsDate(PurchaseDate.Text) = True Then
            EaString = Year(PurchaseDate.Text) & "-" & Month(PurchaseDate.Text) & "-" & Day(PurchaseDate.Text) & " " & Hour(PurchaseDate.Text) & ":" & Minute(PurchaseDate.Text) & ":" & Second(PurchaseDate.Text)
            EaVariant(22) = "PurchaseDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(22) = "PurchaseDate = NULL"
        End If
        If Trim(ReceiveDate.Text).Length <> 0 And IsDate(ReceiveDate.Text) = True Then
            EaString = Year(ReceiveDate.Text) & "-" & Month(ReceiveDate.Text) & "-" & Day(ReceiveDate.Text) & " " & Hour(ReceiveDate.Text) & ":" & Minute(ReceiveDate.Text) & ":" & Second(ReceiveDate.Text)
            EaVariant(23) = "ReceiveDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(23) = "ReceiveDate = NULL"
        End If
        If Trim(InstallDate.Text).Length <> 0 And IsDate(InstallDate.Text) = True Then
            EaString = Year(InstallDate.Text) & "-" & Month(InstallDate.Text) & "-" & Day(InstallDate.Text) & " " & Hour(InstallDate.Text) & ":" & Minute(InstallDate.Text) & ":" & Second(InstallDate.Text)
            EaVariant(24) = "InstallDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(24) = "InstallDate = NULL"
        End If
        If Trim(ExpiryDate.Text).Length <> 0 And IsDate(ExpiryDate.Text) = True Then
            EaString = Year(ExpiryDate.Text) & "-" & Month(ExpiryDate.Text) & "-" & Day(ExpiryDate.Text) & " " & Hour(ExpiryDate.Text) & ":" & Minute(ExpiryDate.Text) & ":" & Second(ExpiryDate.Text)
            EaVariant(25) = "ExpiryDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(25) = "ExpiryDate = NULL"
        End If
        If Trim(UpgradeDate.Text).Length <> 0 And IsDate(UpgradeDate.Text) = True Then
            EaString = Year(UpgradeDate.Text) & "-" & Month(UpgradeDate.Text) & "-" & Day(UpgradeDate.Text) & " " & Hour(UpgradeDate.Text) & ":" & Minute(UpgradeDate.Text) & ":" & Second(UpgradeDate.Text)
            EaVariant(26) = "UpgradeDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(26) = "UpgradeDate = NULL"
        End If
        If Trim(AuditDate.Text).Length <> 0 And IsDate(AuditDate.Text) = True Then
            EaString = Year(AuditDate.Text) & "-" & Month(AuditDate.Text) & "-" & Day(AuditDate.Text) & " " & Hour(AuditDate.Text) & ":" & Minute(AuditDate.Text) & ":" & Second(AuditDate.Text)
            EaVariant(27) = "AuditDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(27) = "AuditDate = NULL"
        End If
        If Trim(SupportRenewalDate.Text).Length <> 0 And IsDate(SupportRenewalDate.Text) = True Then
            EaString = Year(SupportRenewalDate.Text) & "-" & Month(SupportRenewalDate.Text) & "-" & Day(SupportRenewalDate.Text) & " " & Hour(SupportRenewalDate.Text) & ":" & Minute(SupportRenewalDate.Text) & ":" & Second(SupportRenewalDate.Text)
            EaVariant(28) = "SupportRenewalDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(28) = "SupportRenewalDate = NULL"
        End If
        ' The four Tier fields are stored as selected, so when ForceCategorization is enabled only
        ' Tier1 is guaranteed to be non-empty.
        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            EaVariant(29) = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(29) = "Tier1 = ''"
        End If
        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            EaVariant(30) = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(30) = "Tier2 = ''"
        End If
        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            EaVariant(31) = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(31) = "Tier3 = ''"
        End If
        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            EaVariant(32) = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(32) = "Tier4 = ''"
        End If

        ' CreateDate is set only when the record is new, so an update never rewrites it. The value
        ' is the server's local time, in the same unpadded format as the other dates.
        If DBID.Text = "" Then
            If Trim(Now).Length <> 0 And IsDate(Now) = True Then
                EaString = ""
                Dim dtNow As Date = Now
                EaString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                EaVariant(33) = "CreateDate = '" & Trim(EaString) & "'"
            Else
                EaVariant(33) = "CreateDate = NULL"
            End If
        End If
        ' LastModifiedDate is refreshed on every save, whether the record is created or updated.
        If Trim(Now).Length <> 0 And IsDate(Now) = True Then
            EaString = ""
            Dim dtNow As Date = Now
            EaString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            EaVariant(34) = "LastModifiedDate = '" & Trim(EaString) & "'"
        Else
            EaVariant(34) = "LastModifiedDate = NULL"
        End If
        ' The organizational fields use the same quoting and empty-literal rule as the text fields
        ' above.
        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            EaVariant(35) = "Company = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(35) = "Company = ''"
        End If
        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            EaVariant(36) = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(36) = "BusinessUnit = ''"
        End If
        If Trim(SoftwareSite.SelectedItem.Text).Length <> 0 Then
            EaVariant(37) = "Site = '" & Replace(Trim(SoftwareSite.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(37) = "Site = ''"
        End If
        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            EaVariant(38) = "Organization = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(38) = "Organization = ''"
        End If
        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            EaVariant(39) = "Department = '" & Replace(Trim(Department.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(39) = "Department = ''"
        End If
        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            EaVariant(40) = "AssignedTo = '" & Replace(Trim(AssignedTo.SelectedItem.Text), "'", "''") & "'"
        Else
            EaVariant(40) = "AssignedTo = ''"
        End If
        If Trim(SupportID.Text).Length <> 0 Then
            EaVariant(41) = "SupportID = '" & Replace(Trim(SupportID.Text), "'", "''") & "'"
        Else
            EaVariant(41) = "SupportID = ''"
        End If
        If Trim(SupportEMail.Text).Length <> 0 Then
            EaVariant(42) = "SupportEMail = '" & Replace(Trim(SupportEMail.Text), "'", "''") & "'"
        Else
            EaVariant(42) = "SupportEMail = ''"
        End If

        ' For a new record, both Submitter (slot 43) and LastModifiedBy (slot 44) are set to the
        ' current login.
        LoginID = Session("LoginID")
        If DBID.Text = "" Then
            EaVariant(43) = "Submitter = '" & Replace(Trim(LoginID), "'", "''") & "'"
            EaVariant(44) = "LastModifiedBy = '" & Replace(Trim(LoginID), "'", "''") & "'"
            'get an ID# for the new record
            oEASave = CreateObject("EasyAccess.biz")
            ' EASave receives the table name, the key column name and the fragment array. Its Long
            ' return value becomes DBID, so the notification, SLA and lock steps further down all
            ' work with the new ID.
            ReturnValue = oEASave.EASave("Software", "SoftwareID", EaVariant, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = ReturnValue
            oEASave = Nothing

            ' Remove before Add replaces any lock ID left over from an earlier record in this
            ' session.
            Session.Remove("RecordLockSoftwareID")
            Session.Add("RecordLockSoftwareID", ReturnValue)

            ' The button caption switches to the localized "Modify" because the page now holds a
            ' saved record.
            SaveSoftware.Text = Application(Session("Language") & " Modify")
        Else
            ' The Modify right is checked only after all fragments are built, and before the
            ' update call is made.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Asset") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create a Software.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ' On update, slot 43 holds LastModifiedBy and slot 44 stays unset, so the original
            ' Submitter is not written again.
            EaVariant(43) = "LastModifiedBy = '" & Replace(Trim(LoginID), "'", "''") & "'"

            ' The key condition goes through Val, so the ID is inserted as a plain number;
            ' non-numeric text would give "SoftwareID = 0".
            EaString = "SoftwareID = " & Val(DBID.Text)
            ' LoginID is passed here with its quotes doubled. It is reassigned from the raw
            ' session value before the notification call.
            LoginID = Replace(Session("LoginID"), "'", "''")

            'update the record
            EARecordID = DBID.Text
            oEASave = CreateObject("EasyAccess.biz")
            EANewVariant = oEASave.EAUpdate(EARecordID, "Software", EaString, LoginID, EaVariant, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oEASave = Nothing
        End If

        ' The lock keeps the timestamp and the session-ID pair consistent for other requests that
        ' read them. Together the two values record when Software data last changed and from which
        ' session cookie.
        Application.Lock()
        Application("SoftwareDBTimestamp") = Now()
        Application("SoftwareSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        'Notification
        EARecordID = DBID.Text
        LoginID = Session("LoginID")
        oEASave = CreateObject("EasyAccess.biz")
        ' The notification check and the SLA check below run after both creates and updates, using
        ' the ID now held in DBID.
        EaBoolean = oEASave.CheckNotificationCriteria(EARecordID, LoginID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEASave = Nothing

        'SLA
        oEASave = CreateObject("EasyAccess.biz")
        MLBoolean = oEASave.checkSLA(EARecordID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEASave = Nothing

        ' The label is built from the localized word "Software" followed by the untrimmed name as
        ' typed.
        SoftwareTrackingLabel.Text = Application(Session("Language") & " Software") & " " & SoftwareName.Text

        ' These sections are enabled once the record has a database ID.
        Components.Enabled = True
        Attributes.Enabled = True
        Financing.Enabled = True
        Schedule.Enabled = True
        Associations.Enabled = True
        SoftwareAttachments.Enabled = True
        Audit.Enabled = True

        ' Both lock keys are reset to the current record ID. Remove followed by Add replaces
        ' whatever value each key held before.
        Session.Remove("RecordLockSoftwareID")
        Session.Add("RecordLockSoftwareID", DBID.Text)
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Add("RecordLockSoftwareIDTryAndGetLock", DBID.Text)

        ' The redirect reloads the page with a fresh GET, so a browser refresh does not resubmit
        ' the form. Only Session and Application values carry over into that request. The
        ' ThreadAbortException raised here is ignored by PageError.
        Response.Redirect("Software.aspx")

        Exit Sub
' Reached only when the handler was armed at the top of the method.
PageError:
        ' Double quotes in the error description are doubled, and CR and LF characters become
        ' spaces, so the text stays valid inside a single-line VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub
End Class
