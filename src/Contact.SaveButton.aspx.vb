Partial Public Class Contact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the save button is clicked. It checks permission, then validates the form and
    ''' builds column assignments. A blank DBID creates the contact and a filled one updates it.
    ''' Last, it checks the contact list and rebinds the grid.
    ''' </summary>
    Private Sub SaveContactButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveContactButton.Click
        ' Errors jump to bizError only when Tracing is exactly "False". That label has no
        ' statements, so a trapped error ends the handler with no message, and any steps after the
        ' failing line never run.
        If Session("Tracing") = "False" Then
            On Error GoTo bizError
        End If

        Dim strContactID As String
        Dim strFirstName As String
        Dim strLastName As String
        Dim strPhone As String
        Dim SQL As String
        ' Each slot of strValueArray holds one "Column = 'value'" text for the save call, and slot
        ' numbers are fixed. Slots 0 to 21 are plain form fields. Slots 22 to 31 are the five
        ' dropdown ID and name pairs. Slots 32 onward are audit columns. Slots 14 to 18 stay
        ' Nothing when their date or the password is left out.
        Dim strValueArray(255) As Object, thisDate, strTemp As String
        Dim strNewPassword, strNewConfirmPassword As String
        Dim varKeysArray() As String
        Dim boolCreate As Boolean
        Dim varResult As Object
        Dim varOriginatingID As String
        Dim objGroupMembers As Object
        Dim varCurrentID As Object
        Dim rsTempGroup As New ADODB.Recordset
        Dim boolExists As Boolean
        Dim varGroupMembersArray(2)
        Dim objBiz As Object
        Dim strPCode As String
        Dim strRecordLock As String
        Dim varResults As Object
        Dim varID As VariantType

        ' An empty DBID marks a new contact. That choice decides which permission is checked here
        ' and which save path runs further down.
        If Trim(DBID.Text).Length = 0 Then
            boolCreate = True
            ' Single quotes in the login ID are doubled before it is passed on. A False result
            ' stops the save and shows a client-side VBScript message box through ErrorMessage.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a New Contact") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        Else
            boolCreate = False
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & " You do not have permission to Modify a Contact." & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Required fields are checked in this order: ContactID, first name, last name, phone,
        ' e-mail. Only the first missing one is reported, because each failed check exits the
        ' handler.
        If Trim(ContactID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the ContactID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(FirstName.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the First Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(LastName.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Last Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Phone.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Phone Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Email.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the E-Mail Address") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Dates are optional. A blank date passes, but any non-blank text must satisfy IsDate, or
        ' the save stops with a message naming that date.
        If IsNothing(StartDate.Text) = False Then
            If Trim(StartDate.Text) <> "" Then
                If IsDate(StartDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If IsNothing(EndDate.Text) = False Then
            If Trim(EndDate.Text) <> "" Then
                If IsDate(EndDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If IsNothing(RenewalDate.Text) = False Then
            If Trim(RenewalDate.Text) <> "" Then
                If IsDate(RenewalDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Renewal Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If IsNothing(ExpiryDate.Text) = False Then
            If Trim(ExpiryDate.Text) <> "" Then
                If IsDate(ExpiryDate.Text) = False Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Expiry Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        strFirstName = FirstName.Text
        strLastName = LastName.Text
        strPhone = Phone.Text
        strContactID = ContactID.Text

        ' Uniqueness is checked only for a new contact, or when ContactID differs from the value
        ' saved in Session("OriginalContactID"). The check ignores case of surrounding spaces
        ' because both sides are trimmed.
        If (DBID.Text = "") Or (Trim(Session("OriginalContactID")) <> Trim(ContactID.Text)) Then

            objBiz = CreateObject("EasyAccess.biz")

            varResult = objBiz.checkContactIDExists(Replace(strContactID, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)

            objBiz = Nothing

            ' The save is stopped only when the ID already exists and DBID is empty, that is, for
            ' a new contact.
            If (varResult = True) And (DBID.Text = "") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""A Contact with this ContactID already exists. Please specify a unique ContactID. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

        End If

        If Trim(ContactID.Text).Length <> 0 Then
            ' Every text field follows the same pattern: the trimmed value is stored with single
            ' quotes doubled. A blank field still writes an empty string, so clearing a box clears
            ' the column. For example, O'Hara becomes FirstName = 'O''Hara'.
            strValueArray(0) = "ContactID = '" & Replace(Trim(ContactID.Text), "'", "''") & "'"
        Else
            strValueArray(0) = "ContactID = ''"
        End If

        If Trim(FirstName.Text).Length <> 0 Then
            strValueArray(1) = "FirstName = '" & Replace(Trim(FirstName.Text), "'", "''") & "'"
        Else
            strValueArray(1) = "FirstName = ''"
        End If

        If Trim(LastName.Text).Length <> 0 Then
            strValueArray(2) = "LastName = '" & Replace(Trim(LastName.Text), "'", "''") & "'"
        Else
            strValueArray(2) = "LastName = ''"
        End If

        If Trim(Address.Text).Length <> 0 Then
            strValueArray(3) = "StreetAddress = '" & Replace(Trim(Address.Text), "'", "''") & "'"
        Else
            strValueArray(3) = "StreetAddress = ''"
        End If

        If Trim(City.Text).Length <> 0 Then
            strValueArray(4) = "City = '" & Replace(Trim(City.Text), "'", "''") & "'"
        Else
            strValueArray(4) = "City = ''"
        End If

        If Trim(State.SelectedItem.Text).Length <> 0 Then
            ' StateProv takes the selected item's Value, while the blank test uses its Text. The
            ' stored value can therefore differ from what the user sees in the list.
            strValueArray(5) = "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
        Else
            strValueArray(5) = "StateProv = ''"
        End If

        If Trim(Country.Text).Length <> 0 Then
            strValueArray(6) = "Country = '" & Replace(Trim(Country.Text), "'", "''") & "'"
        Else
            strValueArray(6) = "Country = ''"
        End If

        If Trim(ZIP.Text).Length <> 0 Then
            strValueArray(7) = "PCode = '" & Replace(Trim(ZIP.Text), "'", "''") & "'"
        Else
            strValueArray(7) = "PCode = ''"
        End If

        If Trim(Email.Text).Length <> 0 Then
            strValueArray(8) = "EMail = '" & Replace(Trim(Email.Text), "'", "''") & "'"
        Else
            strValueArray(8) = "EMail = ''"
        End If

        If Trim(Phone.Text).Length <> 0 Then
            strValueArray(9) = "Phone = '" & Replace(Trim(Phone.Text), "'", "''") & "'"
        Else
            strValueArray(9) = "Phone = ''"
        End If

        If Trim(Fax.Text).Length <> 0 Then
            strValueArray(10) = "Fax = '" & Replace(Trim(Fax.Text), "'", "''") & "'"
        Else
            strValueArray(10) = "Fax = ''"
        End If

        If Trim(DefaultLanguage.SelectedItem.Text).Length <> 0 Then
            ' SLAName is stored from the language list's visible text. RestoreDirtyData matches
            ' ContactSLA back by text with FindByText, so the two must stay in step.
            strValueArray(11) = "SLAName = '" & Replace(Trim(DefaultLanguage.SelectedItem.Text), "'", "''") & "'"
        Else
            strValueArray(11) = "SLAName = ''"
        End If

        If Trim(Pager.Text).Length <> 0 Then
            strValueArray(12) = "Pager = '" & Replace(Trim(Pager.Text), "'", "''") & "'"
        Else
            strValueArray(12) = "Pager = ''"
        End If

        If Trim(Notes.Text).Length <> 0 Then
            strValueArray(13) = "Comments = '" & Replace(Trim(Notes.Text), "'", "''") & "'"
        Else
            strValueArray(13) = "Comments = ''"
        End If

        If Trim(StartDate.Text) <> "" Then

            ' CDate parses the text using the server culture. The parts are then joined with no
            ' zero padding, so month 3 and day 7 give a value ending in "-3-7 12:00:00". The time
            ' is always noon.
            thisDate = Year(CDate(StartDate.Text)) & "-" & Month(CDate(StartDate.Text)) & "-" & Day(CDate(StartDate.Text)) & " 12:00:00"
            strValueArray(14) = "StartDate = '" & thisDate & "'"

        End If

        If Trim(EndDate.Text) <> "" Then

            thisDate = Year(CDate(EndDate.Text)) & "-" & Month(CDate(EndDate.Text)) & "-" & Day(CDate(EndDate.Text)) & " 12:00:00"
            strValueArray(15) = "EndDate = '" & thisDate & "'"

        End If

        If Trim(RenewalDate.Text) <> "" Then

            thisDate = Year(CDate(RenewalDate.Text)) & "-" & Month(CDate(RenewalDate.Text)) & "-" & Day(CDate(RenewalDate.Text)) & " 12:00:00"
            strValueArray(16) = "RenewalDate = '" & thisDate & "'"

        End If

        If Trim(ExpiryDate.Text) <> "" Then

            thisDate = Year(CDate(ExpiryDate.Text)) & "-" & Month(CDate(ExpiryDate.Text)) & "-" & Day(CDate(ExpiryDate.Text)) & " 12:00:00"
            strValueArray(17) = "ExpiryDate = '" & thisDate & "'"

        End If

        ' Today's date at noon is computed once and reused for the audit date slots.
        Dim dtNow As Date = System.DateTime.Now()
        thisDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 12:00:00"

        ' The literal text "NotChanged" is taken to mean the password was not changed. In that
        ' case slot 18 stays Nothing and no ContactPassword assignment is built.
        If Password.Text <> "NotChanged" Then
            strValueArray(18) = "ContactPassword = '" & Replace(Trim(Password.Text), "'", "''") & "'"
        End If

        If Trim(Title.Text).Length <> 0 Then
            strValueArray(19) = "Title = '" & Replace(Trim(Title.Text), "'", "''") & "'"
        Else
            strValueArray(19) = "Title = ''"
        End If

        If Trim(Workstation.Text).Length <> 0 Then
            strValueArray(20) = "Workstation = '" & Replace(Trim(Workstation.Text), "'", "''") & "'"
        Else
            strValueArray(20) = "Workstation = ''"
        End If

        If Trim(Role.Text).Length <> 0 Then
            strValueArray(21) = "Role = '" & Replace(Trim(Role.Text), "'", "''") & "'"
        Else
            strValueArray(21) = "Role = ''"
        End If

        ' A dropdown counts as blank by its trimmed text, matching the blank entry with value 0
        ' that RestoreDirtyData adds. In that case both the ID and the name are written as empty
        ' strings; otherwise the ID is also quoted.
        If Trim(CompanyDropDown.SelectedItem.Text).Length <> 0 Then
            strValueArray(22) = "CompanyID = '" & Replace(CompanyDropDown.SelectedItem.Value, "'", "''") & "'"
            strValueArray(23) = "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            strValueArray(22) = "CompanyID = ''"
            strValueArray(23) = "CompanyName = ''"
        End If

        If Trim(BusinessUnitDropdown.SelectedItem.Text).Length <> 0 Then
            strValueArray(24) = "BusinessUnitID = '" & Replace(BusinessUnitDropdown.SelectedItem.Value, "'", "''") & "'"
            strValueArray(25) = "BusinessUnitName = '" & Replace(BusinessUnitDropdown.SelectedItem.Text, "'", "''") & "'"
        Else
            strValueArray(24) = "BusinessUnitID = ''"
            strValueArray(25) = "BusinessUnitName = ''"
        End If

        If Trim(SiteDropDown.SelectedItem.Text).Length <> 0 Then
            strValueArray(26) = "SiteID = '" & Replace(SiteDropDown.SelectedItem.Value, "'", "''") & "'"
            strValueArray(27) = "SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            strValueArray(26) = "SiteID = ''"
            strValueArray(27) = "SiteName = ''"
        End If

        If Trim(OrganizationDropDown.SelectedItem.Text).Length <> 0 Then
            strValueArray(28) = "OrganizationID = '" & Replace(OrganizationDropDown.SelectedItem.Value, "'", "''") & "'"
            strValueArray(29) = "OrganizationName = '" & Replace(OrganizationDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            strValueArray(28) = "OrganizationID = ''"
            strValueArray(29) = "OrganizationName = ''"
        End If

        If Trim(DepartmentDropDown.SelectedItem.Text).Length <> 0 Then
            strValueArray(30) = "DepartmentID = '" & Replace(DepartmentDropDown.SelectedItem.Value, "'", "''") & "'"
            strValueArray(31) = "DepartmentName = '" & Replace(DepartmentDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            strValueArray(30) = "DepartmentID = ''"
            strValueArray(31) = "DepartmentName = ''"
        End If

        thisDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 12:00:00"

        If DBID.Text = "" Then

            objBiz = CreateObject("EasyAccess.biz")

            ' For a new contact, EASave returns the new record's key, which becomes DBID. A value
            ' of "-1" is handled as an expired server license and stops the handler.
            varResult = objBiz.EASave("Contact", "Contact_ID", strValueArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

            objBiz = Nothing

            DBID.Text = varResult

            If DBID.Text = "-1" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your Current Server License has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            strValueArray(32) = "LastModifiedDate = '" & thisDate & "'"
            strValueArray(33) = "CreateDate = '" & thisDate & "'"

            If Trim(Session("LoginID")).Length <> 0 Then
                strValueArray(34) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                strValueArray(35) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            ' The new ContactID is added to group 4 as a member. This is the same group number
            ' that the rename update below uses to find its rows.
            varGroupMembersArray(0) = 4
            varGroupMembersArray(1) = Replace(Trim(ContactID.Text), "'", "''")

            objBiz = CreateObject("EasyAccess.biz")

            varResult = objBiz.saveGroupMember(varGroupMembersArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

            objBiz = Nothing

            ' A saved record now has a DBID, so the journal, attribute and attachment controls are
            ' enabled. Deleting a journal entry stays disabled.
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

            ' A grid type of "Clear" is switched to "JournalEntries", so the BindData call near
            ' the end shows journal entries for the new contact.
            If Session("ContactDatagridType") = "Clear" Then
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "JournalEntries")
            End If

            ' The record-lock and original-ID session keys are replaced with the new key and
            ' ContactID. A later save then takes the update path and compares against this
            ' ContactID.
            Session.Remove("RecordLockContactID")
            Session.Add("RecordLockContactID", DBID.Text)

            Session.Remove("OriginalContactID")
            Session.Add("OriginalContactID", ContactID.Text)

        Else
            strValueArray(32) = "LastModifiedDate = '" & thisDate & "'"

            If Trim(Session("LoginID")).Length <> 0 Then
                strValueArray(33) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            ' DBID must be numeric here. CLng raises an error on other text, which ends the
            ' handler when errors are trapped.
            SQL = "Contact_ID = " & CLng(DBID.Text)
            strTemp = Session("LoginID")
            varID = DBID.Text

            objBiz = CreateObject("EasyAccess.biz")

            varResult = objBiz.EAUpdate(varID, "Contact", SQL, strTemp, strValueArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

            objBiz = Nothing

            ' When ContactID was renamed, group 4 member rows still holding the old ID are pointed
            ' at the new one. Updating OriginalContactID afterwards keeps the next save from
            ' repeating this step.
            If Trim(Session("OriginalContactID")) <> Trim(ContactID.Text) Then

                objBiz = CreateObject("EasyAccess.biz")

                varResult = objBiz.EASQL("Update GroupMembers set AgentID = '" & Replace(ContactID.Text, "'", "''") & "' where AgentID = '" & Replace(Session("OriginalContactID"), "'", "''") & "' and GroupID = 4", Session("LoginType"), Session("LoginID"), Session.SessionID)

                objBiz = Nothing

                Session.Remove("OriginalContactID")
                Session.Add("OriginalContactID", ContactID.Text)

            End If
        End If

        objGroupMembers = CreateObject("EasyAccess.biz")

        ' Agent and LDAP-Agent logins fetch every contact with the match-all filter 1=1. Any other
        ' login type gets only the row whose ContactID equals its own login ID.
        If (Session("LoginType") = "Agent") Or (Session("LoginType") = "LDAP-Agent") Then
            varResults = objGroupMembers.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            strRecordLock = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            varResults = objGroupMembers.getContactList(strRecordLock)
        End If

        rsTempGroup = varResults

        objGroupMembers = Nothing

        ' An empty list ends the handler before BindData runs and before the button caption and
        ' buttons are updated.
        If rsTempGroup.EOF = True Then
            rsTempGroup.Close()
            rsTempGroup = Nothing
            Exit Sub
        End If

        rsTempGroup.Sort = "ContactID ASC"

        If Not rsTempGroup.EOF Then
            rsTempGroup.MoveFirst()
        End If

        ' BindData receives only the grid type held in the session; the sorted recordset is closed
        ' right after it returns.
        BindData(Session("ContactDatagridType"))

        rsTempGroup.Close()
        rsTempGroup = Nothing

        ' The button caption switches to the localized "Modify" text, since the form now holds a
        ' saved contact.
        SaveContactButton.Text = Application.Item(Session("Language") & " Modify")

        SelectContact.Enabled = True
        DeleteContactButton.Enabled = True

        Exit Sub

bizError:

    End Sub

End Class
