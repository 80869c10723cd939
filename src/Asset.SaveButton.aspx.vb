Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Crystaldecisions.CrystalReports.Engine
Imports System.Diagnostics.Debug

Partial Public Class Asset
    Inherits System.Web.UI.Page

    'This SaveAsset_Click handles not only Saves, but also Modifies as well
    Private Sub SaveAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsset.Click
        'Error trapping
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing LoggedIn value means the session has expired or was never set up, so the
        ' session is discarded and the user is sent to the login page with a timeout flag;
        ' Response.Redirect ends the request here, so nothing below runs for such a user.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") = False Then
            ' Every user message in this handler is built the same way: the text is looked up in
            ' Application state under the session's language plus the English sentence, then
            ' wrapped in a VBScript MsgBox block that is written into the ErrorMessage label. The
            ' handler then stops without saving.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " You do not have permission to create an Asset.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A date field is rejected only when it holds non-blank text that IsDate cannot parse; a
        ' blank or whitespace-only field passes and is later stored as NULL. For example, text
        ' such as "next week" stops the save, while an empty box does not.
        If Not IsDate(ReceivedDate.Text) And (Not Trim(ReceivedDate.Text).Length = 0) And (Not IsNothing(ReceivedDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Received Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(ReceivedDate)
            Exit Sub
        End If

        ' Same rule as the Received Date check: only non-blank, unparseable text is rejected.
        If Not IsDate(AvailabilityDate.Text) And (Not Trim(AvailabilityDate.Text).Length = 0) And (Not IsNothing(AvailabilityDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Availability Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(AvailabilityDate)
            Exit Sub
        End If

        If Not IsDate(ReturnDate.Text) And (Not Trim(ReturnDate.Text).Length = 0) And (Not IsNothing(ReturnDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Return Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(ReturnDate)
            Exit Sub
        End If

        If Not IsDate(DisposalDate.Text) And (Not Trim(DisposalDate.Text).Length = 0) And (Not IsNothing(DisposalDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Disposal Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(DisposalDate)
            Exit Sub
        End If

        If Not IsDate(AuditDate.Text) And (Not Trim(AuditDate.Text).Length = 0) And (Not IsNothing(AuditDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(AuditDate)
            Exit Sub
        End If

        If Not IsDate(DeployedDate.Text) And (Not Trim(DeployedDate.Text).Length = 0) And (Not IsNothing(DeployedDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Deploy Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(DeployedDate)
            Exit Sub
        End If

        'Mandatory field checking
        Dim CheckForceCategorization As Object = Session.Item("ForceCategorization")
        ' Categorization is enforced only when the session flag is exactly "Enabled"; in that case
        ' Tier1 must have a selected item whose text is not blank.
        If (CheckForceCategorization = "Enabled") Then
            If Trim(Tier1.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                SetFocus(Tier1)
                Exit Sub
            End If
        End If
        'Check to see if AssetID is Blank
        Dim vNewValues(0 To 255) As Object
        ' One recordset variable is shared by both duplicate lookups below, and each lookup closes
        ' it before moving on.
        Dim oRs As New ADODB.Recordset
        ' All of the date checks run before this check, so a bad date is reported before a blank
        ' AssetID.
        If Trim(AssetID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " Please enter the AssetID.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(AssetID)
            Exit Sub
        End If
        'This also checks to see if an AssetID has already been used.

        'Check for Duplicate AssetIDs
        If Trim(DBID.Text) = "" Then 'This is only run on ADD
            Dim oBiz As Object
            ' A new business COM object is created for this lookup and released by setting it to
            ' Nothing on both the found and the not-found paths.
            oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("Asset", "Asset", "Asset = '" & (Replace(AssetID.Text, "'", "''")) & "'", 1, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Any returned row means the AssetID text is already in use, so an add with that ID is
            ' refused.
            If Not oRs.EOF Then
                oRs.Close()
                oBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " There is already an Asset with the same AssetID value. Please specify a unique AssetID.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                SetFocus(AssetID)
                Exit Sub
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        'Check for Duplicate Assets
        If UCase(Trim(Session.Item("CurrentAsset"))) <> UCase(AssetID.Text) Then
            ' This check runs whenever the entered AssetID differs from Session("CurrentAsset"),
            ' ignoring case. That covers renaming an existing asset on modify. If the stored value
            ' is "pc-01" and "PC-01" is typed, the IDs are treated as the same and the lookup is
            ' skipped.
            Dim oBiz As Object
            oBiz = CreateObject("EasyAccess.biz")
            oRs = oBiz.EAGet("Asset", "Asset", "Asset = '" & (Replace(AssetID.Text, "'", "''")) & "'", 1, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.Close()
                oBiz = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " There is already an Asset with the same Asset value. Please specify a unique AssetID.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                SetFocus(AssetID)
                Exit Sub
            End If
            oRs.Close()
            oBiz = Nothing
        End If
        'Check for ValidTransistion
        Dim oBiz2 As Object
        oBiz2 = CreateObject("EasyAccess.biz")
        ' The status transition is checked against DBID.Text, which is blank when adding, and
        ' against the display text of the chosen Status, not its value.
        Dim CheckValidTransistion As Boolean = oBiz2.CheckStatusTransition("Asset", DBID.Text, Status.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz2 = Nothing
        If CheckValidTransistion = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " This is an Invalid Status Transistion. Please select another Status.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            SetFocus(Status)
            Exit Sub
        End If
        ' vNewValues holds one "Column = value" fragment per fixed slot, and the whole array is
        ' passed to the save or update call. Slots 5, 12 and 18 are never assigned, and neither
        ' are slots above 43, so they stay Nothing. Text values are trimmed and have single quotes
        ' doubled.
        If Trim(AssetID.Text).Length <> 0 Then
            vNewValues(0) = "Asset = '" & Replace(Trim(AssetID.Text), "'", "''") & "'"
        Else
            vNewValues(0) = "Asset = ''"
        End If
        If Trim(Comment.Text).Length <> 0 Then
            vNewValues(1) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            vNewValues(1) = "Comments = ''"
        End If
        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            ' Owner stores the selected item's display text.
            vNewValues(2) = "Owner = '" & Replace(Trim(AssignedTo.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(2) = "Owner = ''"
        End If
        If Trim(AssetName.Text).Length <> 0 Then
            vNewValues(3) = "AssetName = '" & Replace(Trim(AssetName.Text), "'", "''") & "'"
        Else
            vNewValues(3) = "AssetName = ''"
        End If
        If Trim(Location.Text).Length <> 0 Then
            vNewValues(4) = "Location = '" & Replace(Trim(Location.Text), "'", "''") & "'"
        Else
            vNewValues(4) = "Location = ''"
        End If
        ' For this list and several others (Status, Priority, manufacturer, supplier, Supported,
        ' ownership), blankness is tested on the item's Text but the stored fragment uses its
        ' Value.
        If Trim(BackupAssetID.SelectedItem.Text).Length <> 0 Then
            vNewValues(6) = "BackupAssetID = '" & Replace(Trim(BackupAssetID.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(6) = "BackupAssetID = ''"
        End If
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            vNewValues(7) = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(7) = "Status = ''"
        End If
        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            vNewValues(8) = "Priority = '" & Replace(Trim(Priority.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(8) = "Priority = ''"
        End If
        If Trim(TagNumber.Text).Length <> 0 Then
            vNewValues(9) = "TagNumber = '" & Replace(Trim(TagNumber.Text), "'", "''") & "'"
        Else
            vNewValues(9) = "TagNumber = ''"
        End If
        If Trim(ModelNumber.Text).Length <> 0 Then
            vNewValues(10) = "Model = '" & Replace(Trim(ModelNumber.Text), "'", "''") & "'"
        Else
            vNewValues(10) = "Model = ''"
        End If
        If Trim(StatusReason.SelectedItem.Text).Length <> 0 Then
            ' StatusReason stores the display text, not the value.
            vNewValues(11) = "StatusReason = '" & Replace(Trim(StatusReason.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(11) = "StatusReason = ''"
        End If
        'There is no 12 in vNewValues
        If Trim(SerialNumber.Text).Length <> 0 Then
            vNewValues(13) = "SerialNumber = '" & Replace(Trim(SerialNumber.Text), "'", "''") & "'"
        Else
            vNewValues(13) = "SerialNumber = ''"
        End If
        If Trim(Version.Text).Length <> 0 Then
            vNewValues(14) = "Version = '" & Replace(Trim(Version.Text), "'", "''") & "'"
        Else
            vNewValues(14) = "Version = ''"
        End If
        If Trim(MfgName.SelectedItem.Text).Length <> 0 Then
            vNewValues(15) = "ManufacturerName = '" & Replace(Trim(MfgName.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(15) = "ManufacturerName = ''"
        End If
        If Trim(SupplierName.SelectedItem.Text).Length <> 0 Then
            vNewValues(16) = "Supplier = '" & Replace(Trim(SupplierName.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(16) = "Supplier = ''"
        End If
        If Trim(PartNumber.Text).Length <> 0 Then
            vNewValues(17) = "PartNumber = '" & Replace(Trim(PartNumber.Text), "'", "''") & "'"
        Else
            vNewValues(17) = "PartNumber = ''"
        End If
        'There is no 18 in vNewValues
        If Trim(Supported.SelectedItem.Text).Length <> 0 Then
            vNewValues(19) = "Supported = '" & Replace(Trim(Supported.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(19) = "Supported = ''"
        End If
        If Trim(OwnershipType.SelectedItem.Text).Length <> 0 Then
            vNewValues(20) = "Ownership = '" & Replace(Trim(OwnershipType.SelectedItem.Value), "'", "''") & "'"
        Else
            vNewValues(20) = "Ownership = ''"
        End If
        Dim sNewValue As String
        ' Now() is captured once, so CreateDate and LastModifiedDate get the identical timestamp
        ' when a record is added.
        Dim dNow As Date = Now()
        If (Not Trim(ReceivedDate.Text).Length = 0) And IsDate(ReceivedDate.Text) Then
            ' Dates are written as year-month-day hour:minute:second without zero padding. A value
            ' with month 3, day 5 and time 14:07:09 yields "-3-5 14:7:9" after the year. A date
            ' with no time part gives " 0:0:0".
            sNewValue = Year(CDate(ReceivedDate.Text)) & "-" & Month(CDate(ReceivedDate.Text)) & "-" & Day(CDate(ReceivedDate.Text)) & " " & Hour(CDate(ReceivedDate.Text)) & ":" & Minute(CDate(ReceivedDate.Text)) & ":" & Second(CDate(ReceivedDate.Text))
            vNewValues(21) = "ReceivedDate = '" & Trim(sNewValue) & "'"
        Else
            ' The NULL fragment for ReceivedDate goes to slot 22 while a parsed value goes to slot
            ' 21, so only one of those two slots is filled on any save.
            vNewValues(22) = "ReceivedDate = NULL"
        End If
        If (Not Trim(AvailabilityDate.Text).Length = 0) And IsDate(AvailabilityDate.Text) Then
            sNewValue = ""
            sNewValue = Year(CDate(AvailabilityDate.Text)) & "-" & Month(CDate(AvailabilityDate.Text)) & "-" & Day(CDate(AvailabilityDate.Text)) & " " & Hour(CDate(AvailabilityDate.Text)) & ":" & Minute(CDate(AvailabilityDate.Text)) & ":" & Second(CDate(AvailabilityDate.Text))
            vNewValues(23) = "Availability = '" & Trim(sNewValue) & "'"
        Else
            vNewValues(23) = "Availability = NULL"
        End If
        If (Not Trim(DeployedDate.Text).Length = 0) And IsDate(DeployedDate.Text) Then
            sNewValue = ""
            sNewValue = Year(CDate(DeployedDate.Text)) & "-" & Month(CDate(DeployedDate.Text)) & "-" & Day(CDate(DeployedDate.Text)) & " " & Hour(CDate(DeployedDate.Text)) & ":" & Minute(CDate(DeployedDate.Text)) & ":" & Second(CDate(DeployedDate.Text))
            vNewValues(24) = "DeployDate = '" & Trim(sNewValue) & "'"
        Else
            vNewValues(24) = "DeployDate = NULL"
        End If
        If (Not Trim(ReturnDate.Text).Length = 0) And IsDate(ReturnDate.Text) Then
            sNewValue = ""
            sNewValue = Year(CDate(ReturnDate.Text)) & "-" & Month(CDate(ReturnDate.Text)) & "-" & Day(CDate(ReturnDate.Text)) & " " & Hour(CDate(ReturnDate.Text)) & ":" & Minute(CDate(ReturnDate.Text)) & ":" & Second(CDate(ReturnDate.Text))
            vNewValues(25) = "ReturnDate = '" & Trim(sNewValue) & "'"
        Else
            vNewValues(25) = "ReturnDate = NULL"
        End If
        If (Not Trim(DisposalDate.Text).Length = 0) And IsDate(DisposalDate.Text) Then
            sNewValue = ""
            sNewValue = Year(CDate(DisposalDate.Text)) & "-" & Month(CDate(DisposalDate.Text)) & "-" & Day(CDate(DisposalDate.Text)) & " " & Hour(CDate(DisposalDate.Text)) & ":" & Minute(CDate(DisposalDate.Text)) & ":" & Second(CDate(DisposalDate.Text))
            vNewValues(26) = "DisposalDate = '" & Trim(sNewValue) & "'"
        Else
            vNewValues(26) = "DisposalDate = NULL"
        End If
        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            vNewValues(27) = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(27) = "Tier1 = ''"
        End If
        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            vNewValues(28) = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(28) = "Tier2 = ''"
        End If
        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            vNewValues(29) = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(29) = "Tier3 = ''"
        End If
        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            vNewValues(30) = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(30) = "Tier4 = ''"
        End If
        ' An empty DBID marks an add, so CreateDate (slot 31) is filled only on add and is left
        ' empty on modify.
        If DBID.Text = "" Then
            If (Not Trim(Now()).Length = 0) And IsDate(Now()) Then
                sNewValue = ""
                sNewValue = Year(dNow) & "-" & Month(dNow) & "-" & Day(dNow) & " " & Hour(dNow) & ":" & Minute(dNow) & ":" & Second(dNow)
                vNewValues(31) = "CreateDate = '" & Trim(sNewValue) & "'"
            Else
                vNewValues(31) = "CreateDate = NULL"
            End If
        End If
        ' LastModifiedDate is set to the captured time on both add and modify.
        If (Not Trim(Now()).Length = 0) And IsDate(Now()) Then
            sNewValue = ""
            sNewValue = Year(dNow) & "-" & Month(dNow) & "-" & Day(dNow) & " " & Hour(dNow) & ":" & Minute(dNow) & ":" & Second(dNow)
            vNewValues(32) = "LastModifiedDate = '" & Trim(sNewValue) & "'"
        Else
            vNewValues(32) = "LastModifiedDate = NULL"
        End If
        If (Not Trim(AuditDate.Text).Length = 0) And IsDate(AuditDate.Text) Then
            sNewValue = ""
            sNewValue = Year(CDate(AuditDate.Text)) & "-" & Month(CDate(AuditDate.Text)) & "-" & Day(CDate(AuditDate.Text)) & " " & Hour(CDate(AuditDate.Text)) & ":" & Minute(CDate(AuditDate.Text)) & ":" & Second(CDate(AuditDate.Text))
            vNewValues(33) = "AuditDate = '" & Trim(sNewValue) & "'"
        Else
            vNewValues(33) = "AuditDate = NULL"
        End If

        ' The organizational fields from Company through Type all store the selected item's
        ' display text.
        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            vNewValues(34) = "Company = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(34) = "Company = ''"
        End If
        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            vNewValues(35) = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(35) = "BusinessUnit = ''"
        End If
        If Trim(AssetSite.SelectedItem.Text).Length <> 0 Then
            vNewValues(36) = "Site = '" & Replace(Trim(AssetSite.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(36) = "Site = ''"
        End If
        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            vNewValues(37) = "Organization = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(37) = "Organization = ''"
        End If
        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            vNewValues(38) = "Department = '" & Replace(Trim(Department.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(38) = "Department = ''"
        End If
        If Trim(Impact.SelectedItem.Text).Length <> 0 Then
            vNewValues(39) = "Impact = '" & Replace(Trim(Impact.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(39) = "Impact = ''"
        End If
        If Trim(AssetClass.SelectedItem.Text).Length <> 0 Then
            vNewValues(40) = "Class = '" & Replace(Trim(AssetClass.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(40) = "Class = ''"
        End If
        If Trim(AssetType.SelectedItem.Text).Length <> 0 Then
            vNewValues(41) = "Type = '" & Replace(Trim(AssetType.SelectedItem.Text), "'", "''") & "'"
        Else
            vNewValues(41) = "Type = ''"
        End If
        ' The login ID becomes the record's Submitter on add and its LastModifiedBy on both paths.
        Dim LastModifiedBy As String = Session.Item("LoginID")
        If DBID.Text = "" Then
            ' The slot meanings differ by path. On add, slot 42 is Submitter and slot 43 is
            ' LastModifiedBy. On modify, slot 42 is LastModifiedBy and slot 43 stays empty.
            vNewValues(42) = "Submitter = '" & Replace(Trim(LastModifiedBy), "'", "''") & "'"
            vNewValues(43) = "LastModifiedBy = '" & Replace(Trim(LastModifiedBy), "'", "''") & "'"
            'Commit the changes
            Dim oBiz As Object
            oBiz = CreateObject("EasyAccess.biz")
            ' The save call returns the new database ID, which is written into DBID.Text. From
            ' then on the page treats the record as existing, and the ID is stored as the
            ' record-lock key in the session.
            Dim kBizDBID As Long = oBiz.EASave("Asset", "AssetID", vNewValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = kBizDBID
            oBiz = Nothing
            Session.Remove("RecordLockAssetID")
            Session.Add("RecordLockAssetID", kBizDBID)
            ' The button caption changes to the localized "Modify" text to match the record's new
            ' state.
            SaveAsset.Text = Application.Item(Session.Item("Language") & " Modify")

        Else 'Mod
            vNewValues(42) = "LastModifiedBy = '" & Replace(Trim(LastModifiedBy), "'", "''") & "'"
            ' Val turns DBID.Text into a number, so the criteria compares numerically. For
            ' example, "42" gives "AssetID = 42", and text with no leading digits gives 0.
            Dim sCriteria As String = "AssetID = " & Val(DBID.Text)
            Dim sLastModifiedBy As String = Replace(Session.Item("LoginID"), "'", "''")
            Dim oBiz As Object
            Dim iFlags As Object
            Dim kBizDBID As Object
            ' The update call receives the raw DBID text as the record key, together with the
            ' numeric criteria string and the quote-escaped login ID.
            kBizDBID = DBID.Text
            oBiz = CreateObject("EasyAccess.biz")
            iFlags = oBiz.EAUpdate(kBizDBID, "Asset", sCriteria, sLastModifiedBy, vNewValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
        End If

        ' The lock ensures that other requests reading these two Application values see the
        ' timestamp and the submitter's session ID written as a pair.
        Application.Lock()
        Application("AssetDBTimestamp") = Now()
        ' Request("...") searches the request collections, so the session cookie value is recorded
        ' as the submitter.
        Application("AssetSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        Dim sAssetID As Object
        sAssetID = DBID.Text
        Dim sLoginID As String = Session.Item("LoginID")
        Dim vDetails As Boolean
        Dim oPop As Object
        ' Notification rules are evaluated for the saved record, using DBID.Text, which by now is
        ' set on both the add and the modify paths.
        oPop = CreateObject("EasyAccess.biz")
        vDetails = oPop.CheckNotificationCriteria(sAssetID, sLoginID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oPop = Nothing

        'Check SLA Information and notify SLA Affected Users
        Dim vSLADetails As Boolean
        Dim oSLAPop As Object
        oSLAPop = CreateObject("EasyAccess.biz")
        ' SLA checking runs after notifications, using the same record ID and session credentials.
        vSLADetails = oSLAPop.checkSLA(sAssetID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oSLAPop = Nothing

        ' The AssetID is HTML-encoded before it is placed in the heading label, because it is free
        ' user text.
        AssetTrackingLabel.Text = Application.Item(Session.Item("Language") & " Asset") & " " & Server.HtmlEncode(AssetID.Text)
        'Redraw the Components DataGrid
        Components.Enabled = True
        'Redraw the Attributes DataGrid
        Attributes.Enabled = True
        'Redraw the Financing DataGrid
        Financing.Enabled = True
        'Redraw the Schedule DataGrid
        Schedule.Enabled = True
        'Redraw the Associations DataGrid
        Associations.Enabled = True
        'Redraw the Audit DataGrid
        Audit.Enabled = True
        'Redraw the Licenses DataGrid
        Licenses.Enabled = True
        'Reset Record Lock
        Session.Remove("RecordLockAssetID")
        ' Both lock keys are reset to DBID.Text as a string. This overwrites the numeric value
        ' stored just after an add, so the reloaded page sees the same key on either path.
        Session.Add("RecordLockAssetID", DBID.Text)
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Add("RecordLockAssetIDTryAndGetLock", DBID.Text)
        ' Redirecting to Asset.aspx reloads the page for the saved record. The redirect aborts the
        ' thread, which the error handler deliberately ignores.
        Response.Redirect("Asset.aspx")
        ' Exit Sub keeps the success path from falling through into the handler label.
        Exit Sub
ErrorHandler:
        ' Handler errors, other than the thread abort raised by Response.Redirect, are shown in a
        ' critical MsgBox. Embedded double quotes are doubled and CR/LF become spaces so the
        ' VBScript string literal stays valid on one line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session.Item("MsgBoxTitle") & """</script>"
        ' The handler is reached only when Session("Tracing") is "False", because only then is On
        ' Error enabled. Otherwise, errors propagate out of this handler unhandled.
        Exit Sub
    End Sub
End Class
