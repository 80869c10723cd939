Imports System.Data.OleDb
Imports ADODB

Partial Class f
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Parses the trimmed text as a whole number and formats it again with the invariant culture,
    ''' so only a plain integer can reach an update fragment. For example, " 0042 " becomes "42" and
    ''' "-7" stays "-7". An empty, non-numeric or out-of-range value throws, and when the error
    ''' handler is armed that ends the save with the generic message.
    ''' </summary>
    Private Shared Function NumericId(ByVal value As String) As String
        Return Long.Parse(Trim(value), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Checks permissions and input, builds the column fragments, and then either inserts or
    ''' updates. After that it runs the notification and SLA checks and refreshes the page controls.
    ''' Each early exit sets ErrorMessage and writes nothing.
    ''' </summary>
    Private Sub SaveCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveCompany.Click
        If Session("Tracing") = "False" Then
            ' When armed, any failure, including a NumericId parse error, jumps to ErrorHandler
            ' and skips every later step.
            On Error GoTo ErrorHandler
        End If

        Dim myPermissionID As Object
        Dim Criteria As String
        Dim LoginID As String
        Dim ResultID As Object
        Dim oApp As Object
        Dim oNotify As Object
        Dim UserName As String
        Dim recsetPerm As ADODB.Recordset
        Dim SaveDate As String
        Dim TheResultID As Object

        ' Response.Redirect ends the request by raising a ThreadAbortException, which is why
        ' ErrorHandler filters that exception out.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A blank DBID marks a new record, so create permission is checked before any field is
        ' validated.
        If DBID.Text = "" AndAlso CheckPermissions(Session("LoginID"), "Create", "Contact") = False Then
            ' The message text is looked up in Application under the language code, a space and
            ' the English sentence. For example, language "EN" gives the key "EN You do not have
            ' permission to Create an Organization". The result is wrapped in a client-side
            ' VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create an Organization") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Only an exactly empty name is rejected. A name made only of spaces passes here and is
        ' stored as an empty OrganizationName below.
        If Name.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Organization Name") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each date is optional: blank or whitespace text skips the check. Otherwise IsDate must
        ' accept it, and CDate later parses the same text, so both follow the server's current
        ' culture.
        If Not IsNothing(StartDate.Text) Then
            If Not Trim(StartDate.Text) = "" Then
                If Not IsDate(StartDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        If Not IsNothing(EndDate.Text) Then
            If Not Trim(EndDate.Text) = "" Then
                If Not IsDate(EndDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        If Not IsNothing(RenewalDate.Text) Then
            If Not Trim(RenewalDate.Text) = "" Then
                If Not IsDate(RenewalDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Renewal Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        If Not IsNothing(ExpiryDate.Text) Then
            If Not Trim(ExpiryDate.Text) = "" Then
                If Not IsDate(ExpiryDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Expiry Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        recsetPerm = New ADODB.Recordset
        ' Each slot has a fixed meaning by index, 0 to 28. Slots not filled below stay Nothing and
        ' are passed along as they are.
        Dim Updates(255) As Object
        Dim strName As String
        ' Doubling single quotes keeps the name inside its SQL string literal, so O'Neil becomes
        ' O''Neil. The result is reused by the cascade updates further down.
        strName = Replace(Trim(Name.Text), "'", "''")
        ' The length is coerced to Boolean, so any nonzero length counts as True.
        If Trim(Name.Text).Length Then
            Updates(0) = "OrganizationName = '" & Replace(Trim(Name.Text), "'", "''") & "'"
        Else
            Updates(0) = "OrganizationName = ''"
        End If
        ' The branch is chosen by the item's text, not its value. The blank item with value 0
        ' therefore takes the else branch. A saved North(12) gives "CompanyID = 12".
        If Trim(CompanyDropDown.SelectedItem.Text).Length Then
            Updates(1) = "CompanyID = " & NumericId(CompanyDropDown.SelectedItem.Value)
        Else
            Updates(1) = "CompanyID = ''"
        End If
        If Trim(CompanyDropDown.SelectedItem.Text).Length Then
            Updates(2) = "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            Updates(2) = "CompanyName = Null"
        End If
        If Trim(BusinessUnitDropDown.SelectedItem.Text).Length Then
            Updates(3) = "BusinessUnitID = " & NumericId(BusinessUnitDropDown.SelectedItem.Value)
        Else
            Updates(3) = "BusinessUnitID = ''"
        End If
        If Trim(BusinessUnitDropDown.SelectedItem.Text).Length Then
            Updates(4) = "BusinessUnitName = '" & Replace(BusinessUnitDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            Updates(4) = "BusinessUnitName = Null"
        End If
        If Trim(SiteDropDown.SelectedItem.Text).Length Then
            Updates(5) = "SiteID = " & NumericId(SiteDropDown.SelectedItem.Value)
        Else
            Updates(5) = "SiteID = ''"
        End If
        If Trim(SiteDropDown.SelectedItem.Text).Length Then
            Updates(6) = "SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            Updates(6) = "SiteName = Null"
        End If
        If Trim(Address.Text).Length Then
            Updates(7) = "StreetAddress = '" & Replace(Trim(Address.Text), "'", "''") & "'"
        Else
            Updates(7) = "StreetAddress = ''"
        End If
        If Trim(City.Text).Length Then
            Updates(8) = "City = '" & Replace(Trim(City.Text), "'", "''") & "'"
        Else
            Updates(8) = "City = ''"
        End If
        ' State alone stores the selected value rather than the text. RestoreDirtyData selects it
        ' by text, so the value matches what is shown.
        If Trim(State.SelectedItem.Value).Length Then
            Updates(9) = "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
        Else
            Updates(9) = "StateProv = ''"
        End If
        If Trim(Country.Text).Length Then
            Updates(10) = "Country = '" & Replace(Trim(Country.Text), "'", "''") & "'"
        Else
            Updates(10) = "Country = ''"
        End If
        If Trim(Zip.Text).Length Then
            Updates(11) = "PCode = '" & Replace(Trim(Zip.Text), "'", "''") & "'"
        Else
            Updates(11) = "PCode = ''"
        End If
        If Trim(Website.Text).Length Then
            Updates(12) = "WebSite = '" & Replace(Trim(Website.Text), "'", "''") & "'"
        Else
            Updates(12) = "WebSite = ''"
        End If
        If Trim(Phone.Text).Length Then
            Updates(13) = "Phone = '" & Replace(Trim(Phone.Text), "'", "''") & "'"
        Else
            Updates(13) = "Phone = ''"
        End If
        If Trim(Fax.Text).Length Then
            Updates(14) = "Fax = '" & Replace(Trim(Fax.Text), "'", "''") & "'"
        Else
            Updates(14) = "Fax = ''"
        End If
        ' SLA, Status, Connectivity and Category save the selected item's text, which
        ' RestoreDirtyData may have overwritten in place on item 0.
        If Trim(SLA.SelectedItem.Text).Length Then
            Updates(15) = "SLAName = '" & Replace(Trim(SLA.SelectedItem.Text), "'", "''") & "'"
        Else
            Updates(15) = "SLAName = ''"
        End If
        If Trim(Comment.Text).Length Then
            Updates(16) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            Updates(16) = "Comments = ''"
        End If
        If Trim(Status.SelectedItem.Text).Length Then
            Updates(17) = "Status = '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "'"
        Else
            Updates(17) = "Status = ''"
        End If
        If Trim(Connectivity.SelectedItem.Text).Length Then
            Updates(18) = "Connectivity = '" & Replace(Trim(Connectivity.SelectedItem.Text), "'", "''") & "'"
        Else
            Updates(18) = "Connectivity = ''"
        End If
        If Trim(Vendor.Text).Length Then
            Updates(19) = "Vendor = '" & Replace(Trim(Vendor.Text), "'", "''") & "'"
        Else
            Updates(19) = "Vendor = ''"
        End If
        If Trim(Category.SelectedItem.Text).Length Then
            Updates(20) = "Category = '" & Replace(Trim(Category.SelectedItem.Text), "'", "''") & "'"
        Else
            Updates(20) = "Category = ''"
        End If
        If Not Trim(StartDate.Text) = "" Then
            ' The parts are joined without zero padding, and the time is fixed at noon. Day 5 of
            ' month 3 gives "…-3-5 12:00:00". A blank date leaves its slot, 21 to 24, unset.
            SaveDate = Year(CDate(StartDate.Text)) & "-" & Month(CDate(StartDate.Text)) & "-" & Day(CDate(StartDate.Text)) & " 12:00:00"
            Updates(21) = "StartDate = '" & SaveDate & "'"
        End If
        If Not Trim(EndDate.Text) = "" Then
            SaveDate = Year(CDate(EndDate.Text)) & "-" & Month(CDate(EndDate.Text)) & "-" & Day(CDate(EndDate.Text)) & " 12:00:00"
            Updates(22) = "EndDate = '" & SaveDate & "'"
        End If
        If Not Trim(RenewalDate.Text) = "" Then
            SaveDate = Year(CDate(RenewalDate.Text)) & "-" & Month(CDate(RenewalDate.Text)) & "-" & Day(CDate(RenewalDate.Text)) & " 12:00:00"
            Updates(23) = "RenewalDate = '" & SaveDate & "'"
        End If
        If Not Trim(ExpiryDate.Text) = "" Then
            SaveDate = Year(CDate(ExpiryDate.Text)) & "-" & Month(CDate(ExpiryDate.Text)) & "-" & Day(CDate(ExpiryDate.Text)) & " 12:00:00"
            Updates(24) = "ExpiryDate = '" & SaveDate & "'"
        End If

        ' The time of day is dropped. Every save stamps today's date at 12:00:00.
        Dim dtNow As Date = Date.Now
        SaveDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 12:00:00"
        ' Slots 25 to 28 differ by path. On insert, 26 is CreateDate. On modify, 26 is
        ' LastModifiedBy and 27 and 28 stay unset.
        If DBID.Text = "" Then
            ' adding a new record
            Updates(25) = "LastModifiedDate = '" & SaveDate & "'"
            Updates(26) = "CreateDate = '" & SaveDate & "'"
            ' An empty login ID leaves the submitter and modifier slots unset.
            If Trim(Session("LoginID")).Length Then
                Updates(27) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                Updates(28) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            ' We can't add a new record unless we have Create permission
            If CheckPermissions(Session("LoginID"), "Create", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create an Organization") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            oApp = CreateObject("EasyAccess.biz")
            ' The returned ID is written to DBID. The next click therefore takes the modify path,
            ' and the notification and SLA calls below use the new record.
            ResultID = oApp.EASave("Organization", "OrganizationID", Updates, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = ResultID
            ' These controls only make sense once the record has an ID. Deleting a journal entry
            ' stays disabled until one is chosen.
            JournalEntry.Visible = True
            SaveJournal.Visible = True
            SaveJournal.Enabled = True
            DeleteJournalEntry.Visible = True
            DeleteJournalEntry.Enabled = False
            DeleteJournalEntryYes.Visible = True
            DeleteJournalEntryNo.Visible = True
            JournalEntriesButton.Enabled = True
            JournalEntry.Enabled = True
            AttributesButton.Enabled = True
            Attachments.Enabled = True
            ' The grid type changes from "Clear" to journal entries, so the BindData call at the
            ' end shows the new record's journal.
            If Session("OrganizationDatagridType") = "Clear" Then
                Session.Remove("OrganizationDatagridType")
                Session.Add("OrganizationDatagridType", "JournalEntries")
            End If
            Session.Remove("RecordLockOrganizationID")
            ' The lock key now points at the newly created record.
            Session.Add("RecordLockOrganizationID", DBID.Text)
        Else
            ' modifying an existing record
            ' We can't modify an existing record unless we have Modify permission
            Updates(25) = "LastModifiedDate = '" & SaveDate & "'"
            If Trim(Session("LoginID")).Length Then
                Updates(26) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            ' The modify check comes after the fragments are built but before any back-end call,
            ' so a refusal leaves the stored record untouched.
            If CheckPermissions(Session("LoginID"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Modify an Organization") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            ' NumericId throws on a non-numeric DBID before EAUpdate is reached.
            Criteria = "OrganizationID = " & NumericId(DBID.Text)
            LoginID = Replace(Trim(Session("LoginID")), "'", "''")
            Dim DBID0 As VariantType
            DBID0 = DBID.Text
            oApp = CreateObject("EasyAccess.biz")
            ResultID = oApp.EAUpdate(DBID0, "Organization", Criteria, LoginID, Updates, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Carry a changed organization name over to its departments and contacts
            If Session("OriginalOrganizationName") <> Trim(Name.Text) Then
                oApp = CreateObject("EasyAccess.biz")
                ' The escaped name from strName updates departments and then contacts. Both
                ' updates are filtered on the parsed numeric ID.
                ResultID = oApp.EASQL("Update Department Set OrganizationName = '" & strName & "' Where OrganizationID = " & NumericId(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                oApp = Nothing
                oApp = CreateObject("EasyAccess.biz")
                ResultID = oApp.EASQL("Update Contact Set OrganizationName = '" & strName & "' Where OrganizationID = " & NumericId(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                oApp = Nothing
                Session.Remove("OriginalOrganizationName")
                ' Storing the new name means the next save with the same name skips the cascade.
                Session.Add("OriginalOrganizationName", Trim(Name.Text))
            End If
        End If

        '
        ' if Notifications for this record, send them out
        ' each Notification Criteria that is selected does a check on the field values.
        '
        myPermissionID = DBID.Text
        UserName = Session("LoginID")
        oNotify = CreateObject("EasyAccess.biz")
        ' This runs after both paths, with DBID holding either the new or the existing ID.
        TheResultID = oNotify.CheckNotificationCriteria(myPermissionID, UserName, "Organization", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oNotify = Nothing

        '' now check to see if there is a SLA for this Database, Table and Record....

        oNotify = CreateObject("EasyAccess.biz")
        ' The SLA check uses the same record ID as the notification check.
        ResultID = oNotify.checkSLA(myPermissionID, "Organization", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oNotify = Nothing

        ' The button now says Modify, which matches the path the next click takes.
        SaveCompany.Text = Application.Item(Session("Language") & " Modify")
        ' HtmlEncode makes markup typed into the name display as literal text.
        Label1.Text = Application.Item(Session("Language") & " Organization") & " " & Server.HtmlEncode(Name.Text)
        DeleteCompany.Enabled = True

        oApp = Nothing
        ' Rebinding with the current grid type shows rows that belong to the saved record.
        BindData(Session("OrganizationDatagridType"))
        Exit Sub
ErrorHandler:
        ' The filtered ThreadAbortException comes from the redirect. Every other error shows a
        ' fixed message that does not say what failed.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Organization could not be saved. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
