Imports ADODB
Imports System.Web.Mail
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.Reporting.WebForms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Xml.XPath
Imports System.Xml.Xsl

Partial Public Class Department
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the department form, builds an array of "Column = value" fragments from the
    ''' controls, and either creates a Department row through EASave (when DBID is blank) or updates
    ''' the existing row through EAUpdate. SaveDirtyData runs first, then the login check and the
    ''' field checks, each of which can end the click early with a message box script in
    ''' ErrorMessage. After a create, the new key goes into DBID and the journal, attribute and
    ''' attachment controls are switched on. After an update, a changed name is copied into Contact
    ''' rows. Both paths finish by relabelling the button and rebinding the grid with BindData.
    ''' </summary>
    Private Sub SaveDepartment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveDepartment.Click
        ' The trap is armed only when Tracing is exactly "False". Otherwise errors reach the
        ' caller instead of producing the generic failure message.
        If Session("Tracing") = "False" Then
            On Error GoTo trap
        End If
        ' This runs before the login check and before any validation, so it runs even when the
        ' save is rejected below.
        SaveDirtyData()
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request by raising ThreadAbortException. The trap below
            ' skips its message for that exception.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Each message is read from Application state under a key made of the session language, a
        ' space and the English text. For example, Language "French" gives the key "French Please
        ' enter the Department Name.", and the result is placed inside a VBScript MsgBox call.
        If Len(Trim(Name.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Department Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Blank dates are allowed. Only nonblank text that IsDate rejects stops the save, so the
        ' CDate calls further down see only blank or parseable text.
        If (Not (IsNothing(StartDate.Text)) AndAlso Trim(StartDate.Text) <> "" AndAlso Not (IsDate(StartDate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If (Not (IsNothing(EndDate.Text)) AndAlso Trim(EndDate.Text) <> "" AndAlso Not (IsDate(EndDate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If (Not (IsNothing(RenewalDate.Text)) AndAlso Trim(RenewalDate.Text) <> "" AndAlso Not (IsDate(RenewalDate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Renewal Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If (Not (IsNothing(ExpiryDate.Text)) AndAlso Trim(ExpiryDate.Text) <> "" AndAlso Not (IsDate(ExpiryDate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Expiry Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim rec As New ADODB.Recordset
        ' The array has 256 slots, 0 to 255, but only slots 0 to 30 are ever filled. The rest stay
        ' Nothing and are passed along with the others.
        Dim values(255) As Object
        Dim where As String
        Dim Key As Object
        Dim RecordID As VariantType
        Dim NameString As String = Replace((Trim(Name.Text)), "'", "''")
        Dim udf As Object = CreateObject("EasyAccess.biz")

        If Len(Trim(Name.Text)) <> 0 Then
            ' Single quotes are doubled before the text is put between quotes, so a name like
            ' O'Neil is written as 'O''Neil'.
            values(0) = "DepartmentName = '" & Replace((Trim(Name.Text)), "'", "''") & "'"
        Else
            values(0) = "DepartmentName = ''"
        End If
        ' The branch depends on the selected item's text, but the saved ID is its value. The blank
        ' item (text "", value 0) therefore gives CompanyID = '' rather than 0, and its name slot
        ' gives Null.
        If Len(Trim(CompanyDropDown.SelectedItem.Text)) <> 0 Then
            values(1) = "CompanyID = '" & Replace(Trim(CompanyDropDown.SelectedItem.Value), "'", "''") & "'"
        Else
            values(1) = "CompanyID = ''"
        End If
        If Len(Trim(CompanyDropDown.SelectedItem.Text)) <> 0 Then
            values(2) = "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            values(2) = "CompanyName = Null"
        End If
        If Len(Trim(BusinessUnitDropDown.SelectedItem.Text)) <> 0 Then
            values(3) = "BusinessUnitID = '" & Replace(Trim(BusinessUnitDropDown.SelectedItem.Value), "'", "''") & "'"
        Else
            values(3) = "BusinessUnitID = ''"
        End If
        If Len(Trim(BusinessUnitDropDown.SelectedItem.Text)) <> 0 Then
            values(4) = "BusinessUnitName = '" & Replace(BusinessUnitDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            values(4) = "BusinessUnitName = Null"
        End If
        If Len(Trim(SiteDropDown.SelectedItem.Text)) <> 0 Then
            values(5) = "SiteID = '" & Replace(Trim(SiteDropDown.SelectedItem.Value), "'", "''") & "'"
        Else
            values(5) = "SiteID = ''"
        End If
        If Len(Trim(SiteDropDown.SelectedItem.Text)) <> 0 Then
            values(6) = "SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            values(6) = "SiteName = Null"
        End If
        If Len(Trim(OrganizationDropDown.SelectedItem.Text)) <> 0 Then
            values(7) = "OrganizationID = '" & Replace(Trim(OrganizationDropDown.SelectedItem.Value), "'", "''") & "'"
        Else
            values(7) = "OrganizationID = ''"
        End If
        If Len(Trim(OrganizationDropDown.SelectedItem.Text)) <> 0 Then
            values(8) = "OrganizationName = '" & Replace(OrganizationDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            values(8) = "OrganizationName = Null"
        End If
        If Len(Trim(Address.Text)) <> 0 Then
            values(9) = "StreetAddress = '" & Replace((Trim(Address.Text)), "'", "''") & "'"
        Else
            values(9) = "StreetAddress = ''"
        End If
        If Len(Trim(City.Text)) <> 0 Then
            values(10) = "City = '" & Replace((Trim(City.Text)), "'", "''") & "'"
        Else
            values(10) = "City = ''"
        End If
        ' For State, SLA, Status, Connectivity and Category, the selected item's value is stored,
        ' not its text.
        If Len(Trim(State.SelectedItem.Value)) <> 0 Then
            values(11) = "StateProv = '" & Replace((Trim(State.SelectedItem.Value)), "'", "''") & "'"
        Else
            values(11) = "StateProv = ''"
        End If
        If Len(Trim(Country.Text)) <> 0 Then
            values(12) = "Country = '" & Replace((Trim(Country.Text)), "'", "''") & "'"
        Else
            values(12) = "Country = ''"
        End If
        If Len(Trim(Zip.Text)) <> 0 Then
            values(13) = "PCode = '" & Replace((Trim(Zip.Text)), "'", "''") & "'"
        Else
            values(13) = "PCode = ''"
        End If
        If Len(Trim(Website.Text)) <> 0 Then
            values(14) = "WebSite = '" & Replace((Trim(Website.Text)), "'", "''") & "'"
        Else
            values(14) = "WebSite = ''"
        End If
        If Len(Trim(Phone.Text)) <> 0 Then
            values(15) = "Phone = '" & Replace((Trim(Phone.Text)), "'", "''") & "'"
        Else
            values(15) = "Phone = ''"
        End If
        If Len(Trim(Fax.Text)) <> 0 Then
            values(16) = "Fax = '" & Replace((Trim(Fax.Text)), "'", "''") & "'"
        Else
            values(16) = "Fax = ''"
        End If
        If Len(Trim(SLA.SelectedItem.Value)) <> 0 Then
            values(17) = "SLAName = '" & Replace((Trim(SLA.SelectedItem.Value)), "'", "''") & "'"
        Else
            values(17) = "SLAName = ''"
        End If
        If Len(Trim(Comment.Text)) <> 0 Then
            values(18) = "Comments = '" & Replace((Trim(Comment.Text)), "'", "''") & "'"
        Else
            values(18) = "Comments = ''"
        End If
        If Len(Trim(Status.SelectedItem.Value)) <> 0 Then
            values(19) = "Status = '" & Replace((Trim(Status.SelectedItem.Value)), "'", "''") & "'"
        Else
            values(19) = "Status = ''"
        End If
        If Len(Trim(Connectivity.SelectedItem.Value)) <> 0 Then
            values(20) = "Connectivity = '" & Replace((Trim(Connectivity.SelectedItem.Value)), "'", "''") & "'"
        Else
            values(20) = "Connectivity = ''"
        End If
        If Len(Trim(Vendor.Text)) <> 0 Then
            values(21) = "Vendor = '" & Replace((Trim(Vendor.Text)), "'", "''") & "'"
        Else
            values(21) = "Vendor = ''"
        End If
        If Len(Trim(Category.SelectedItem.Value)) <> 0 Then
            values(22) = "Category = '" & Replace((Trim(Category.SelectedItem.Value)), "'", "''") & "'"
        Else
            values(22) = "Category = ''"
        End If
        If (Trim(StartDate.Text) <> "") Then
            ' The date is parsed with CDate and rewritten as year-month-day with a fixed time of
            ' 12:00:00. Month and day are not zero-padded, so month 7 and day 5 end in "-7-5
            ' 12:00:00". Blank text gives Null.
            Dim Startdatestring As String = CType(CInt(Year((CDate(StartDate.Text)))), String) + "-" + CType(CInt(Month((CDate(StartDate.Text)))), String) + "-" + CType(CInt(Microsoft.VisualBasic.DateAndTime.Day((CDate(StartDate.Text)))), String) + " 12:00:00"
            values(23) = "StartDate = " & "'" & Startdatestring & "'"
        Else
            values(23) = "StartDate = Null"
        End If
        If (Trim(EndDate.Text) <> "") Then
            Dim EndDateString As String = CType(CInt(Year((CDate(EndDate.Text)))), String) + "-" + CType(CInt(Month((CDate(EndDate.Text)))), String) + "-" + CType(CInt(Microsoft.VisualBasic.DateAndTime.Day((CDate(EndDate.Text)))), String) + " 12:00:00"
            values(24) = "EndDate = " & "'" & EndDateString & "'"
        Else
            values(24) = "EndDate = Null"
        End If
        If (Trim(RenewalDate.Text) <> "") Then
            Dim RenewalDateString As String = CType(CInt(Year((CDate(RenewalDate.Text)))), String) + "-" + CType(CInt(Month((CDate(RenewalDate.Text)))), String) + "-" + CType(CInt(Microsoft.VisualBasic.DateAndTime.Day((CDate(RenewalDate.Text)))), String) + " 12:00:00"
            values(25) = "RenewalDate = " & "'" & RenewalDateString & "'"
        Else
            values(25) = "RenewalDate = Null"
        End If
        If (Trim(ExpiryDate.Text) <> "") Then
            Dim ExpiryDateString As String = CType(CInt(Year((CDate(ExpiryDate.Text)))), String) + "-" + CType(CInt(Month((CDate(ExpiryDate.Text)))), String) + "-" + CType(CInt(Microsoft.VisualBasic.DateAndTime.Day((CDate(ExpiryDate.Text)))), String) + " 12:00:00"
            values(26) = "ExpiryDate = " & "'" & ExpiryDateString & "'"
        Else
            values(26) = "ExpiryDate = Null"
        End If
        ' Today's date is built in the same format, so creation and modification stamps record the
        ' day at noon, not the actual time.
        Dim DateNow As String = CType(CInt(Year((Now))), String) + "-" + CType(CInt(Month((Now))), String) + "-" + CType(CInt(Microsoft.VisualBasic.DateAndTime.Day((Now))), String) + " 12:00:00"
        ' A blank DBID means the record has never been saved, so this is the create path.
        If (Trim(DBID.Text) = "") Then

            values(27) = "LastModifiedDate = " & "'" & DateNow & "'"
            values(28) = "CreateDate = " & "'" & DateNow & "'"
            ' Submitter and LastModifiedBy are filled only when LoginID is nonblank. Otherwise
            ' slots 29 and 30 stay Nothing.
            If Len(Trim(Session("LoginID"))) <> 0 Then
                values(29) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                values(30) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            ' The permission checked is "Modify" on "Contact". A refusal exits after the fragments
            ' are built but before anything is written.
            If CheckPermissions(Session("LoginID"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Deparment.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            udf = CreateObject("EasyAccess.biz")

            ' The key returned by EASave is written into DBID, so the next click on this page
            ' takes the update path.
            Key = udf.EASave("Department", "DepartmentID", values, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            DBID.Text = CType(Key, String)
            ' Controls that need a saved record are switched on now. DeleteJournalEntry is made
            ' visible but stays disabled.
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
            ' A grid type of "Clear" becomes "JournalEntries", so the BindData call at the end
            ' shows the new record's journal entries.
            If Session("DepartmentDatagridType") = "Clear" Then
                Session.Remove("DepartmentDatagridType")
                Session.Add("DepartmentDatagridType", "JournalEntries")
            End If
            ' The record lock key now holds the new record's ID.
            Session.Remove("RecordLockDepartmentID")
            Session.Add("RecordLockDepartmentID", DBID.Text)
        Else
            ' Slots 28 and 29 are left Nothing on update, so CreateDate and Submitter are not part
            ' of the values passed to EAUpdate.
            values(27) = "LastModifiedDate = " & "'" & DateNow & "'"
            If Len(Trim(Session("LoginID"))) <> 0 Then
                values(30) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            If CheckPermissions(Session("LoginID"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Modify a Deparment.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            ' CInt on DBID.Text raises an error for non-numeric text. With the trap armed, that
            ' ends the save with the generic message.
            where = "DepartmentID = " & CInt(DBID.Text) & ""
            ' NameString is overwritten here with the escaped login ID, and that is what EAUpdate
            ' receives.
            NameString = Replace((Trim(Session("LoginID"))), "'", "''")
            RecordID = DBID.Text

            udf = CreateObject("EasyAccess.biz")
            Key = udf.EAUpdate(RecordID, "Department", where, NameString, values, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' When the session key is absent, it compares as an empty string, so any nonblank name
            ' triggers the Contact update. Refreshing the session value afterwards stops the same
            ' rename from being repeated on the next save.
            If Session("OriginalDepartmentName") <> Name.Text Then
                udf = CreateObject("EasyAccess.biz")

                ' Contact rows for this department carry their own copy of the department name, so
                ' a rename is pushed to them by ID.
                Key = udf.EASQL("Update Contact Set DepartmentName = '" & Replace(Name.Text, "'", "''") & "' Where DepartmentID = " & CInt(DBID.Text), Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                udf = Nothing
                Session.Remove("OriginalDepartmentName")
                Session.Add("OriginalDepartmentName", Name.Text)
            End If
        End If
        udf = Nothing
        ' After any successful save, the button shows the localized "Modify" text, and the header
        ' shows the HTML-encoded name.
        SaveDepartment.Text = Application.Item(Session("Language") & " Modify")
        Label1.Text = Server.HtmlEncode(Name.Text)
        DeleteDepartment.Enabled = True
        ' The grid is rebound with the current grid type, which the create path may just have
        ' changed.
        BindData(Session("DepartmentDatagridType"))
        Exit Sub
' This is reached only when tracing is off. The generic message is shown for any error except
' ThreadAbortException, so a redirect passes through without a message.
trap:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Department could not be saved. "", vbCritical, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

End Class
