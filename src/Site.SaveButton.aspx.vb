Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Site
    Inherits System.Web.UI.Page

    Private Sub SaveOffice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveOffice.Click
        ' Errors are trapped only under the exact "False" value. Once trapped, any runtime error
        ' below jumps to the label at the end, so the remaining steps are skipped silently,
        ' including any that follow a write that already succeeded.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' A session without a LoggedIn value is sent to the login page, with a flag telling it
            ' the session timed out.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A blank DBID marks a site that has not been saved yet. The Create permission on
        ' "Contact" is therefore checked before any field validation, so a user without it sees
        ' only the permission message.
        If DBID.Text = "" AndAlso CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
            ' The message is looked up in Application state by the session language plus the
            ' English text. It is rendered as a VBScript MsgBox inside ErrorMessage, so the
            ' browser shows it when the page returns.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Site") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Trim makes a name of only spaces count as empty.
        If Trim(Name.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Site Name") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Every date is optional. Only a non-blank entry must pass IsDate, and it is checked here
        ' so the conversions below cannot fail on bad text.
        If Not IsNothing(StartDate.Text) AndAlso Trim(StartDate.Text) <> "" Then
            If Not IsDate(StartDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(EndDate.Text) AndAlso Trim(EndDate.Text) <> "" Then
            If Not IsDate(EndDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(RenewalDate.Text) AndAlso Trim(RenewalDate.Text) <> "" Then
            If Not IsDate(RenewalDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Renewal Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        If Not IsNothing(ExpiryDate.Text) AndAlso Trim(ExpiryDate.Text) <> "" Then
            If Not IsDate(ExpiryDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Expiry Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Dim oRecordset As New ADODB.Recordset
        ' The array has 256 slots, and each used slot holds one ready "Column = value" fragment
        ' for the save call. Slots 0–22 are the only ones assigned, and a slot that is never
        ' assigned stays Nothing, such as slot 15 when StartDate is blank.
        Dim saFieldValues(255) As Object
        Dim sContactName, sLoginName, sSite, sDBID, sDate As String
        Dim sNewSite, obj, oNotify, SLANotifysql, oDBID As Object
        Dim iSiteID As VariantType

        sSite = Replace(Trim(Name.Text), "'", "''")

        oNotify = CreateObject("EasyAccess.biz")
        oNotify = Nothing

        'lets make the sql statement and See if we have a new record or update to old record
        If Trim(Name.Text).Length <> 0 Then
            ' Single quotes are doubled before quoting, so a name such as O'Neil is stored as
            ' SiteName = 'O''Neil'.
            saFieldValues(0) = "SiteName = '" & Replace(Trim(Name.Text), "'", "''") & "'"
        Else
            saFieldValues(0) = "SiteName = ''"
        End If
        ' Emptiness is tested on the item's display text, but the stored ID comes from its Value.
        ' A blank company gives an empty-string ID while its name becomes Null.
        If Trim(CompanyDropDown.SelectedItem.Text).Length <> 0 Then
            saFieldValues(1) = "CompanyID = '" & Replace(Trim(CompanyDropDown.SelectedItem.Value), "'", "''") & "'"
        Else
            saFieldValues(1) = "CompanyID = ''"
        End If
        If Trim(CompanyDropDown.SelectedItem.Text).Length <> 0 Then
            saFieldValues(2) = "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            saFieldValues(2) = "CompanyName = Null"
        End If
        If Trim(BusinessUnitDropDown.SelectedItem.Text).Length <> 0 Then
            saFieldValues(3) = "BusinessUnitID = '" & Replace(Trim(BusinessUnitDropDown.SelectedItem.Value), "'", "''") & "'"
        Else
            saFieldValues(3) = "BusinessUnitID = ''"
        End If
        If Trim(BusinessUnitDropDown.SelectedItem.Text).Length <> 0 Then
            saFieldValues(4) = "BusinessUnitName = '" & Replace(BusinessUnitDropDown.SelectedItem.Text, "'", "''") & "'"
        Else
            saFieldValues(4) = "BusinessUnitName = Null"
        End If
        If Trim(Address.Text).Length <> 0 Then
            saFieldValues(5) = "StreetAddress = '" & Replace(Trim(Address.Text), "'", "''") & "'"
        Else
            saFieldValues(5) = "StreetAddress = ''"
        End If
        If Trim(City.Text).Length <> 0 Then
            saFieldValues(6) = "City = '" & Replace(Trim(City.Text), "'", "''") & "'"
        Else
            saFieldValues(6) = "City = ''"
        End If
        ' State is tested and stored by its Value.
        If Trim(State.SelectedItem.Value).Length <> 0 Then
            saFieldValues(7) = "StateProv = '" & Replace(Trim(State.SelectedItem.Value), "'", "''") & "'"
        Else
            saFieldValues(7) = "StateProv = ''"
        End If
        If Trim(Country.Text).Length <> 0 Then
            saFieldValues(8) = "Country = '" & Replace(Trim(Country.Text), "'", "''") & "'"
        Else
            saFieldValues(8) = "Country = ''"
        End If
        If Trim(Zip.Text).Length <> 0 Then
            saFieldValues(9) = "PCode = '" & Replace(Trim(Zip.Text), "'", "''") & "'"
        Else
            saFieldValues(9) = "PCode = ''"
        End If
        If Trim(Phone.Text).Length <> 0 Then
            saFieldValues(10) = "Phone = '" & Replace(Trim(Phone.Text), "'", "''") & "'"
        Else
            saFieldValues(10) = "Phone = ''"
        End If
        If Trim(Fax.Text).Length <> 0 Then
            saFieldValues(11) = "Fax = '" & Replace(Trim(Fax.Text), "'", "''") & "'"
        Else
            saFieldValues(11) = "Fax = ''"
        End If
        If Trim(SLA.SelectedItem.Value).Length <> 0 Then
            saFieldValues(12) = "SLAName = '" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "'"
        Else
            saFieldValues(12) = "SLAName = ''"
        End If

        If Trim(Comment.Text).Length <> 0 Then
            saFieldValues(13) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            saFieldValues(13) = "Comments = ''"
        End If

        ' Status is stored by its display text, not its Value.
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            saFieldValues(14) = "Status = '" & Replace(Trim(Status.SelectedItem.Text), "'", "''") & "'"
        Else
            saFieldValues(14) = "Status = ''"
        End If

        If Trim(StartDate.Text) <> "" Then
            ' Year, Month and Day are not zero-padded, so the fourth day of the seventh month of a
            ' year Y becomes 'Y-7-4 12:00:00'. Every stored date is pinned to noon.
            sDate = CStr(Year(StartDate.Text)) & "-" & CStr(Month(CDate(StartDate.Text))) & "-" & CStr(Day(CDate(StartDate.Text))) & " 12:00:00"
            saFieldValues(15) = "StartDate = '" & sDate & "'"
        End If
        If Trim(EndDate.Text) <> "" Then
            sDate = CStr(Year(EndDate.Text)) & "-" & CStr(Month(CDate(EndDate.Text))) & "-" & CStr(Day(CDate(EndDate.Text))) & " 12:00:00"
            saFieldValues(16) = "EndDate = '" & sDate & "'"
        End If
        If Trim(RenewalDate.Text) <> "" Then
            sDate = CStr(Year(RenewalDate.Text)) & "-" & CStr(Month(CDate(RenewalDate.Text))) & "-" & CStr(Day(CDate(RenewalDate.Text))) & " 12:00:00"
            saFieldValues(17) = "RenewalDate = '" & sDate & "'"
        End If
        If Trim(ExpiryDate.Text) <> "" Then
            sDate = CStr(Year(ExpiryDate.Text)) & "-" & CStr(Month(CDate(ExpiryDate.Text))) & "-" & CStr(Day(CDate(ExpiryDate.Text))) & " 12:00:00"
            saFieldValues(18) = "ExpiryDate = '" & sDate & "'"
        End If
        ' Creation and modification stamps use today's date at a fixed noon, so the actual time of
        ' the save is not recorded.
        Dim dtNow As Date = Now
        sDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " 12:00:00"
        ' Insert path. DBID is filled from the save result below, so the next click on this button
        ' takes the update branch.
        If DBID.Text = "" Then
            saFieldValues(19) = "LastModifiedDate = '" & sDate & "'"
            saFieldValues(20) = "CreateDate = '" & sDate & "'"
            ' Submitter and LastModifiedBy are set only when the session has a non-blank LoginID.
            ' Otherwise slots 21 and 22 stay Nothing.
            If Trim(Session("LoginID")).Length <> 0 Then
                saFieldValues(21) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                saFieldValues(22) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Site") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            obj = CreateObject("EasyAccess.biz")
            ' EASave receives the table, key column and field fragments and returns the new key,
            ' which is written into DBID.
            sNewSite = obj.EASave("Site", "SiteID", saFieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = sNewSite
            ' The journal, attribute and attachment controls are turned on only now that the site
            ' has a key to attach them to.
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

            ' A grid type of "Clear" is switched to "JournalEntries", so the BindData call at the
            ' end shows the new site's journal.
            If Session("SiteDatagridType") = "Clear" Then
                Session.Remove("SiteDatagridType")
                Session.Add("SiteDatagridType", "JournalEntries")
            End If


            ' The record lock is pointed at the newly created site.
            Session.Remove("RecordLockSiteID")
            Session.Add("RecordLockSiteID", DBID.Text)
        Else
            ' Update path. Slots 20 and 21 are left unassigned here, so CreateDate and Submitter
            ' are not part of the update.
            saFieldValues(19) = "LastModifiedDate = '" & sDate & "'"
            If Trim(Session("LoginID")).Length <> 0 Then
                saFieldValues(22) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            ' Modify permission is checked only after the fragments are built but before anything
            ' is written.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Modify a Site") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            'We are not dealing with a fresh record so lets just update it
            sDBID = "SiteID = " & CInt(DBID.Text)
            sContactName = Replace(Trim(Session("LoginID")), "'", "''")
            ' CInt raises an error if DBID does not hold a whole number. With tracing off, that
            ' ends the handler with nothing saved.
            iSiteID = CInt(DBID.Text)
            obj = CreateObject("EasyAccess.biz")
            ' EAUpdate gets the numeric key, the "SiteID = n" condition, the escaped login and the
            ' fragments.
            sNewSite = obj.EAUpdate(iSiteID, "Site", sDBID, sContactName, saFieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The untrimmed Name.Text is compared with the name remembered in session. On a
            ' rename, the new name is copied into the Organization, Department and Contact rows
            ' that carry this SiteID.
            If Session("OriginalSiteName") <> Name.Text Then
                obj = CreateObject("EasyAccess.biz")
                sNewSite = obj.EASQL("Update Organization Set SiteName = '" & Replace(Name.Text, "'", "''") & "' Where SiteID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                obj = CreateObject("EasyAccess.biz")
                sNewSite = obj.EASQL("Update Department Set SiteName = '" & Replace(Name.Text, "'", "''") & "' Where SiteID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing

                obj = CreateObject("EasyAccess.biz")
                sNewSite = obj.EASQL("Update Contact Set SiteName = '" & Replace(Name.Text, "'", "''") & "' Where SiteID = " & CInt(DBID.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
                obj = Nothing
                ' The remembered name is replaced, so saving again with the same name skips these
                ' three updates.
                Session.Remove("OriginalSiteName")
                Session.Add("OriginalSiteName", Name.Text)
            End If
        End If

        ' The key here comes from either branch: the new ID after an insert or the existing one
        ' after an update.
        oDBID = DBID.Text
        sLoginName = Session("LoginID")

        ' Check Notification Crieteria here
        oNotify = CreateObject("EasyAccess.biz")
        ' The notification check and then the SLA check run after the save, so both see the record
        ' as just written.
        SLANotifysql = oNotify.CheckNotificationCriteria(oDBID, sLoginName, "Site", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oNotify = Nothing

        oNotify = CreateObject("EasyAccess.biz")
        sNewSite = oNotify.checkSLA(oDBID, "Site", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oNotify = Nothing


        ' The button caption switches to the localized "Modify" text. The site name is
        ' HTML-encoded before it goes into the label.
        SaveOffice.Text = Application.Item(Session("Language") & " Modify")
        Label1.Text = Application.Item(Session("Language") & " Site") & " " & HttpUtility.HtmlEncode(Name.Text)
        DeleteOffice.Enabled = True
        obj = Nothing
        ' The grid is rebound with whatever grid type the session now holds.
        Call BindData(Session("SiteDatagridType"))

' Trapped errors land here and the method ends without a message.
ErrorHandler:

    End Sub

End Class
