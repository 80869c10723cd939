Imports ADODB
Imports FreeTextBoxControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Partial Public Class Company
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the Save button. It validates the form and turns each field into a "Column =
    ''' 'value'" fragment in Values. If DBID is blank it inserts the record through EASave;
    ''' otherwise it updates it through EAUpdate. Either way it then runs the notification and SLA
    ''' checks for the record and rebinds the grid.
    ''' </summary>
    Private Sub SaveCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCompany.Click
        Dim RecordID As Object
        Dim RecordNumber As VariantType
        Dim Result As Object
        Dim LoginID As String
        Dim CompanyID As String
        Dim Notification As Object
        Dim NotificationResult As Object
        Dim rsTemp As Recordset
        Dim Values() As Object
        Dim CurrentDate As String
        Dim bizObject As Object
        ' Errors are routed to ErrorHandler only when the session's Tracing value is the string
        ' "False". Any other value, including a missing one, leaves errors untrapped, so they
        ' surface as ordinary page exceptions.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' A session without the LoggedIn marker is sent to the login page. Response.Redirect ends
        ' the response by raising ThreadAbortException, which is why ErrorHandler ignores that
        ' exception type.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A blank DBID means the company has not been stored yet, so create permission is
        ' required; otherwise modify permission is needed. Single quotes in the login ID are
        ' doubled before it is passed to CheckPermissions.
        If Trim(DBID.Text) = "" Then
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") Then
                ' Messages reach the user as a client-side VBScript MsgBox written into the
                ' ErrorMessage label. The text is read from Application state under the session
                ' language followed by a space and the English sentence, so a language value of EN
                ' looks up "EN You do not have permission to Create a Company".
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Company") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        Else
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & "You do not have permission to Modify a Company. " & """" & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Company name is the only required field, and text made only of spaces counts as empty.
        If Trim(Name.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Company Name") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Each of the four date boxes may be left blank. Only non-blank text is tested with
        ' IsDate, and one bad date stops the save before anything is written.
        If Not IsNothing(StartDate.Text) Then
            If Trim(StartDate.Text) <> "" Then
                If Not IsDate(StartDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a proper Date format / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If Not IsNothing(EndDate.Text) Then
            If Trim(EndDate.Text) <> "" Then
                If Not IsDate(EndDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a proper Date format / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If
        If Not IsNothing(RenewalDate.Text) Then
            If Trim(RenewalDate.Text) <> "" Then
                If Not IsDate(RenewalDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Renewal Date is not a proper Date format / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        If Not IsNothing(ExpiryDate.Text) Then
            If Trim(ExpiryDate.Text) <> "" Then
                If Not IsDate(ExpiryDate.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Expiry Date is not a proper Date format / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If
        End If

        ' Start Creating the SQL Insert command and put in values
        rsTemp = New ADODB.Recordset
        ' Each column has a fixed slot in Values (indexes 0 to 255), and only slots 0 to 22 are
        ' filled below. Slots 15 to 18 are set only when their date is given, 20 only on create,
        ' and 21 and 22 only when the login ID is non-blank, so any other slot stays Nothing.
        ReDim Values(255)

        LoginID = Replace(Trim(Name.Text), "'", "''")
        Notification = CreateObject("EasyAccess.biz")
        ' Text fields are trimmed and single quotes are doubled, so O'Neil becomes 'O''Neil'
        ' inside the fragment. An empty box still writes an empty string, so clearing a field
        ' blanks that column on update.
        If Trim(Name.Text).Length <> 0 Then
            Values(0) = "CompanyName = '" & Replace(Trim(Name.Text), "'", "''") & "'"
        Else
            Values(0) = "CompanyName = ''"
        End If

        If Trim(Address.Text).Length <> 0 Then
            Values(1) = "StreetAddress = '" & Replace(Trim(Address.Text), "'", "''") & "'"
        Else
            Values(1) = "StreetAddress = ''"
        End If
        If Trim(City.Text).Length <> 0 Then
            Values(2) = "City = '" & Replace(Trim(City.Text), "'", "''") & "'"
        Else
            Values(2) = "City = ''"
        End If
        ' For State, the selected item's Value decides whether the field counts as empty, but the
        ' item's display Text is what gets stored.
        If Trim(State.SelectedItem.Value).Length <> 0 Then
            Values(3) = "StateProv = '" & Replace(Trim(State.SelectedItem.Text), "'", "''") & "'"
        Else
            Values(3) = "StateProv = ''"
        End If
        If Trim(Country.Text).Length <> 0 Then
            Values(4) = "Country = '" & Replace(Trim(Country.Text), "'", "''") & "'"
        Else
            Values(4) = "Country = ''"
        End If
        If Trim(Zip.Text).Length <> 0 Then
            Values(5) = "PCode = '" & Replace(Trim(Zip.Text), "'", "''") & "'"
        Else
            Values(5) = "PCode = ''"
        End If
        If Trim(Website.Text).Length <> 0 Then
            Values(6) = "WebSite = '" & Replace(Trim(Website.Text), "'", "''") & "'"
        Else
            Values(6) = "WebSite = ''"
        End If
        If Trim(Phone.Text).Length <> 0 Then
            Values(7) = "Phone = '" & Replace(Trim(Phone.Text), "'", "''") & "'"
        Else
            Values(7) = "Phone = ''"
        End If
        If Trim(Fax.Text).Length <> 0 Then
            Values(8) = "Fax = '" & Replace(Trim(Fax.Text), "'", "''") & "'"
        Else
            Values(8) = "Fax = ''"
        End If

        If Trim(Comment.Text).Length <> 0 Then
            Values(9) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            Values(9) = "Comments = ''"
        End If

        ' For Status, Category, Connectivity and SLA, the selected item's Value is stored rather
        ' than its display text.
        If Trim(Status.SelectedItem.Value).Length <> 0 Then
            Values(10) = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
        Else
            Values(10) = "Status = ''"
        End If

        If Trim(Category.SelectedItem.Value).Length <> 0 Then
            Values(11) = "Category = '" & Replace(Trim(Category.SelectedItem.Value), "'", "''") & "'"
        Else
            Values(11) = "Category = ''"
        End If
        If Trim(Connectivity.SelectedItem.Value).Length <> 0 Then
            Values(12) = "Connectivity = '" & Replace(Trim(Connectivity.SelectedItem.Value), "'", "''") & "'"
        Else
            Values(12) = "Connectivity = ''"
        End If
        If Trim(Vendor.Text).Length <> 0 Then
            Values(13) = "Vendor = '" & Replace(Trim(Vendor.Text), "'", "''") & "'"
        Else
            Values(13) = "Vendor = ''"
        End If
        If Trim(SLA.SelectedItem.Value).Length <> 0 Then
            Values(14) = "SLAName = '" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "'"
        Else
            Values(14) = "SLAName = ''"
        End If

        ' Dates are rebuilt as year-month-day with a fixed time of 12:00:00, and any time the user
        ' typed is dropped. Month and day are not zero-padded, so single-digit values appear as
        ' one digit. A blank date leaves its slot unset, so that column gets no assignment.
        If Trim(StartDate.Text) <> "" Then
            CurrentDate = Year(StartDate.Text) & "-" & Month(StartDate.Text) & "-" & Day(StartDate.Text) & " 12:00:00"
            Values(15) = "StartDate = '" & CurrentDate & "'"
        End If
        If Trim(EndDate.Text) <> "" Then
            CurrentDate = Year(EndDate.Text) & "-" & Month(EndDate.Text) & "-" & Day(EndDate.Text) & " 12:00:00"
            Values(16) = "EndDate = '" & CurrentDate & "'"
        End If
        If Trim(RenewalDate.Text) <> "" Then
            CurrentDate = Year(RenewalDate.Text) & "-" & Month(RenewalDate.Text) & "-" & Day(RenewalDate.Text) & " 12:00:00"
            Values(17) = "RenewalDate = '" & CurrentDate & "'"
        End If
        If Trim(ExpiryDate.Text) <> "" Then
            CurrentDate = Year(ExpiryDate.Text) & "-" & Month(ExpiryDate.Text) & "-" & Day(ExpiryDate.Text) & " 12:00:00"
            Values(18) = "ExpiryDate = '" & CurrentDate & "'"
        End If

        ' The timestamp for today is also fixed at noon, so LastModifiedDate and CreateDate record
        ' the day only.
        Dim dtNow As Date = Date.Now
        CurrentDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " 12:00:00"
        If Trim(DBID.Text).Length = 0 Then
            Values(19) = "LastModifiedDate = '" & CurrentDate & "'"
            Values(20) = "CreateDate = '" & CurrentDate & "'"
            ' Submitter and LastModifiedBy are both set to the escaped login ID on create. If the
            ' login ID is blank, both slots are left unset.
            If Trim(Session("LoginID")).Length <> 0 Then
                Values(21) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                Values(22) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Company") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            bizObject = CreateObject("EasyAccess.biz")
            ' EASave receives the table name, the key column name and the fragments. Its return
            ' value is taken as the new record's ID and placed in DBID, so any later save from
            ' this page takes the update branch.
            Result = bizObject.EASave("Company", "CompanyID", Values, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = Result
            ' Now that the record exists, the journal, attribute and attachment controls are
            ' turned on, while the delete-journal-entry button is shown but left disabled.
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
            ' A grid mode of "Clear" is switched to JournalEntries, so the BindData call at the
            ' end shows journal entries for the new record.
            If Session("CompanyDatagridType") = "Clear" Then
                Session.Remove("CompanyDatagridType")
                Session.Add("CompanyDatagridType", "JournalEntries")
            End If
            ' The record lock key is replaced with the ID just returned by EASave.
            Session.Remove("RecordLockCompanyID")
            Session.Add("RecordLockCompanyID", DBID.Text)
        Else
            ' Update
            Values(19) = "LastModifiedDate = '" & CurrentDate & "'"
            ' On update only LastModifiedDate and LastModifiedBy are set, while slots 20 and 21
            ' (CreateDate and Submitter) stay unset.
            If Trim(Session("LoginID")).Length <> 0 Then
                Values(22) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Modify a Company") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' CInt turns DBID into the where clause, for example "CompanyID = 42". Text that is
            ' not a number, or is out of Integer range, raises an error that ErrorHandler reports
            ' when trapping is on.
            CompanyID = "CompanyID = " & CInt(DBID.Text)

            ' LoginID is reassigned to the escaped login ID here, and EAUpdate receives it
            ' alongside the raw session login ID.
            LoginID = Replace(Session("LoginID"), "'", "''")
            RecordNumber = CType(DBID.Text, Integer)
            bizObject = CreateObject("EasyAccess.biz")
            Result = bizObject.EAUpdate(RecordNumber, "Company", CompanyID, LoginID, Values, Session("LoginType"), Session("LoginID"), Session.SessionID)

            bizObject = Nothing
            'CRM The following lines of code were inserted as a work around to keep all places a record is referenced name consistent
            'It is true this could have been done with joins but since the Company Name is normalized it would have not given the
            'total solution
            ' If no company name changes are made then assume this is ok and do nothing
            If Session("OriginalCompanyName") <> Trim(Name.Text) Then
                ' When the saved name differs from OriginalCompanyName in the session, the copy of
                ' the name held in BusinessUnit, Site, Organization, Department and Contact rows
                ' for this CompanyID is overwritten. If OriginalCompanyName is missing from the
                ' session, the names compare as unequal for any non-empty name, so the copies are
                ' rewritten.
                bizObject = CreateObject("EasyAccess.biz")
                Result = bizObject.EASQL("Update BusinessUnit Set CompanyName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where CompanyID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                bizObject = CreateObject("EasyAccess.biz")
                Result = bizObject.EASQL("Update Site Set CompanyName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where CompanyID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                bizObject = CreateObject("EasyAccess.biz")
                Result = bizObject.EASQL("Update Organization Set CompanyName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where CompanyID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                bizObject = CreateObject("EasyAccess.biz")
                Result = bizObject.EASQL("Update Department Set CompanyName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where CompanyID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                bizObject = CreateObject("EasyAccess.biz")
                Result = bizObject.EASQL("Update Contact Set CompanyName = '" & Replace(Trim(Name.Text), "'", "''") & "' Where CompanyID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing
                ' The session's original name is reset to the saved name, so a later save that
                ' keeps the same name skips these five updates.
                Session.Remove("OriginalCompanyName")
                Session.Add("OriginalCompanyName", Trim(Name.Text))
            End If
        End If
        ' Both branches leave DBID holding the record's ID. The notification-criteria check and
        ' the SLA check then run for that record after every save that gets this far.
        RecordID = DBID.Text
        LoginID = Session("LoginID")
        Notification = CreateObject("EasyAccess.biz")
        NotificationResult = Notification.CheckNotificationCriteria(RecordID, LoginID, "Company", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Notification = Nothing
        Notification = CreateObject("EasyAccess.biz")
        Result = Notification.checkSLA(RecordID, "Company", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Notification = Nothing

        ' The button caption switches to the localized "Modify" because the record now exists. The
        ' header label shows the name HTML-encoded.
        SaveCompany.Text = Application.Item(Session("Language") & " Modify")
        Label1.Text = Server.HtmlEncode(Name.Text)
        bizObject = Nothing

        ' The grid is rebound using whatever mode the session holds, which on a first save may
        ' have just been set to JournalEntries.
        BindData(Session("CompanyDatagridType"))
        Exit Sub
ErrorHandler:
        ' Redirect aborts are ignored here. Other errors are shown in a MsgBox, with double quotes
        ' turned into single quotes and line breaks into spaces, so the message cannot end the
        ' VBScript string literal early or break it across lines.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Err.Description, """", "'"), vbCrLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
