Imports System.Web.UI.WebControls
Imports ADODB


Partial Public Class Asset
    Inherits System.Web.UI.Page


    Private Sub SavePreDefinedAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SavePreDefinedAsset.Click

        ' Errors jump to ErrorHandler only when Session("Tracing") is "False". Under any other
        ' value, including a missing one, they go on to ASP.NET instead of becoming a message box.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A session without its LoggedIn entry is abandoned and sent to the login page.
        ' Response.Redirect ends the request by raising ThreadAbortException, so nothing below
        ' runs.
        If Session("LoggedIn") Is Nothing Then
            ' The User has logged out of the application.  The CRES Dashboard cannot be called
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The login ID is passed with single quotes doubled, the same escaping the SQL fragments
        ' below use. Without permission only the message is set, and nothing is saved.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") Then
            ' Each message box text is looked up in Application state under a key made of the
            ' session's language followed by the English sentence. The text is then wrapped in a
            ' client-side VBScript MsgBox that the ErrorMessage label renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create an Asset.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else

            'If a date field is not a date format, flag the user.
            If Not IsDate(Me.ReceivedDate.Text) And Not Trim(Me.ReceivedDate.Text).Length = 0 And Not IsNothing(Me.ReceivedDate.Text) Then
                ' Each date box fails only when it is non-blank and IsDate rejects it, so empty
                ' dates pass. The boxes are checked in a fixed order: received, availability,
                ' return, disposal, audit, deployed. Only the first bad one is reported and given
                ' focus.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Received Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                ' Only the message and focus are set on this path; no query runs and the form
                ' keeps every typed value.
                SetFocus(ReceivedDate)
            ElseIf Not IsDate(Me.AvailabilityDate.Text) And Not Trim(Me.AvailabilityDate.Text).Length = 0 And Not IsNothing(Me.AvailabilityDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Availability Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(AvailabilityDate)
            ElseIf Not IsDate(Me.ReturnDate.Text) And Not Trim(Me.ReturnDate.Text).Length = 0 And Not IsNothing(Me.ReturnDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Return Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(ReturnDate)
            ElseIf Not IsDate(Me.DisposalDate.Text) And Not Trim(Me.DisposalDate.Text).Length = 0 And Not IsNothing(Me.DisposalDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Disposal Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(DisposalDate)
            ElseIf Not IsDate(Me.AuditDate.Text) And Not Trim(Me.AuditDate.Text).Length = 0 And Not IsNothing(Me.AuditDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(AuditDate)
            ElseIf Not IsDate(Me.DeployedDate.Text) And Not Trim(Me.DeployedDate.Text).Length = 0 And Not IsNothing(Me.DeployedDate.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Deploy Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(DeployedDate)
            Else


                'Declare our fields array to temporarily store our name/value pairs
                Dim Fields(255) As Object
                ' This Recordset is replaced by whatever EAGet returns. Each returned recordset is
                ' closed before the next query or before leaving the method.
                Dim SelectedRow As Recordset = New Recordset
                Dim DateString As String
                Dim CurrentAssetDBID As Long
                ' DataAccess is late bound, so each EAGet, EASave and EASQL call is resolved at
                ' run time. A new instance is created from the "EasyAccess.biz" ProgID for each
                ' call and set to Nothing afterwards.
                Dim DataAccess As Object
                Dim CurrentDBID As Object
                Dim CurrentSubmitter As String
                Dim SourceID As Object
                Dim SourceIDValue As String


                'This check offers enough testing to prevent most instances of overlapping AssetID
                '(Asset key) duplicates.  It also works to prevent any issues arising from delayed 
                'Multi-user postings, because the uniquness of the AssetID will always be tested
                'at the time of posting, regardless of date.

                If Trim(AssetID.Text).Length > 0 AndAlso Trim(DBID.Text) = "" Then

                    'potential AssetID problem - check for duplicate
                    DataAccess = CreateObject("EasyAccess.biz")
                    ' For a new record (an AssetID typed and DBID blank), this asks for at most
                    ' one Asset row whose Asset column equals the typed text. The AssetID < 0
                    ' filter matches rows whose key was made negative after saving, as done
                    ' further down.
                    SelectedRow = DataAccess.EAGet("Asset", "Asset", "Asset = '" & Replace(AssetID.Text, "'", "''") & "' And AssetID < 0", 1, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    ' Any returned row means the value is taken. The save stops here before any
                    ' field is built, and focus returns to the AssetID box.
                    If Not SelectedRow.EOF Then
                        SelectedRow.Close()
                        DataAccess = Nothing
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Asset with the same AssetID value. Please specify a unique AssetID.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                        SetFocus(AssetID)
                        Exit Sub
                    Else
                        SelectedRow.Close()
                        DataAccess = Nothing
                    End If

                End If

                ' A second, identical lookup runs whenever the typed value differs from
                ' Session("CurrentAsset"). Only the session value is trimmed, so typing "PC-1 "
                ' against a stored "PC-1" still triggers the check. For a new record with a blank
                ' session value, both checks run the same query.
                If Not Trim(Session("CurrentAsset")) = AssetID.Text Then
                    'new asset name - check for duplicate
                    DataAccess = CreateObject("EasyAccess.biz")
                    SelectedRow = DataAccess.EAGet("Asset", "Asset", "Asset = '" & Replace(AssetID.Text, "'", "''") & "' And AssetID < 0", 1, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If Not SelectedRow.EOF Then
                        SelectedRow.Close()
                        DataAccess = Nothing
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " There is already an Asset with the same Asset value. Please specify a unique AssetID.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                        SetFocus(AssetID)
                        Exit Sub
                    Else
                        SelectedRow.Close()
                        DataAccess = Nothing
                    End If

                End If

                ' Fields holds one "Column = 'value'" fragment per slot. Each value comes from a
                ' trimmed control with single quotes doubled, so O'Brien becomes 'O''Brien'. A
                ' blank control writes an empty string literal, not NULL.
                If Trim(AssetID.Text).Length <> 0 Then
                    Fields(0) = "Asset = '" & Replace(Trim(AssetID.Text), "'", "''") & "'"
                Else
                    Fields(0) = "Asset = ''"
                End If

                If Trim(Comment.Text).Length <> 0 Then
                    Fields(1) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
                Else
                    Fields(1) = "Comments = ''"
                End If

                ' Drop-down lists are tested by their displayed Text. SelectedItem must exist: a
                ' list with no selection raises an error here, which goes to ErrorHandler when
                ' tracing is off.
                If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
                    Fields(2) = "Owner = '" & Replace(Trim(AssignedTo.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(2) = "Owner = ''"
                End If

                If Trim(AssetName.Text).Length <> 0 Then
                    Fields(3) = "AssetName = '" & Replace(Trim(AssetName.Text), "'", "''") & "'"
                Else
                    Fields(3) = "AssetName = ''"
                End If

                If Trim(Location.Text).Length <> 0 Then
                    Fields(4) = "Location = '" & Replace(Trim(Location.Text), "'", "''") & "'"
                Else
                    Fields(4) = "Location = ''"
                End If

                If Trim(BackupAssetID.SelectedItem.Text).Length <> 0 Then
                    ' BackupAssetID checks the displayed Text but stores the item's Value, and so
                    ' do Status, Priority, MfgName, SupplierName, Supported and OwnershipType. An
                    ' item whose text is blank writes an empty string whatever its Value holds.
                    Fields(6) = "BackupAssetID = '" & Replace(Trim(BackupAssetID.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(6) = "BackupAssetID = ''"
                End If

                If Trim(Status.SelectedItem.Text).Length <> 0 Then
                    Fields(7) = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(7) = "Status = ''"
                End If

                If Trim(Priority.SelectedItem.Text).Length <> 0 Then
                    Fields(8) = "Priority = '" & Replace(Trim(Priority.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(8) = "Priority = ''"
                End If

                If Trim(TagNumber.Text).Length <> 0 Then
                    Fields(9) = "TagNumber = '" & Replace(Trim(TagNumber.Text), "'", "''") & "'"
                Else
                    Fields(9) = "TagNumber = ''"
                End If

                If Trim(ModelNumber.Text).Length <> 0 Then
                    Fields(10) = "Model = '" & Replace(Trim(ModelNumber.Text), "'", "''") & "'"
                Else
                    Fields(10) = "Model = ''"
                End If

                If Trim(StatusReason.SelectedItem.Text).Length <> 0 Then
                    ' StatusReason, like AssignedTo, the four tiers and the organisation lists
                    ' further down, stores the displayed Text rather than the item's Value.
                    Fields(11) = "StatusReason = '" & Replace(Trim(StatusReason.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(11) = "StatusReason = ''"
                End If

                If Trim(SerialNumber.Text).Length <> 0 Then
                    Fields(13) = "SerialNumber = '" & Replace(Trim(SerialNumber.Text), "'", "''") & "'"
                Else
                    Fields(13) = "SerialNumber = ''"
                End If

                If Trim(Version.Text).Length <> 0 Then
                    Fields(14) = "Version = '" & Replace(Trim(Version.Text), "'", "''") & "'"
                Else
                    Fields(14) = "Version = ''"
                End If

                If Trim(MfgName.SelectedItem.Text).Length <> 0 Then
                    Fields(15) = "ManufacturerName = '" & Replace(Trim(MfgName.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(15) = "ManufacturerName = ''"
                End If

                If Trim(SupplierName.SelectedItem.Text).Length <> 0 Then
                    Fields(16) = "Supplier = '" & Replace(Trim(SupplierName.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(16) = "Supplier = ''"
                End If

                If Trim(PartNumber.Text).Length <> 0 Then
                    Fields(17) = "PartNumber = '" & Replace(Trim(PartNumber.Text), "'", "''") & "'"
                Else
                    Fields(17) = "PartNumber = ''"
                End If

                If Trim(Supported.SelectedItem.Text).Length <> 0 Then
                    Fields(19) = "Supported = '" & Replace(Trim(Supported.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(19) = "Supported = ''"
                End If

                If Trim(OwnershipType.SelectedItem.Text).Length <> 0 Then
                    Fields(20) = "Ownership = '" & Replace(Trim(OwnershipType.SelectedItem.Value), "'", "''") & "'"
                Else
                    Fields(20) = "Ownership = ''"
                End If

                ' Dates arrive here already validated, so a non-blank value always takes the first
                ' branch. The string is built part by part without zero padding: month 3, day 7 at
                ' 9:05 gives year-3-7 9:5:0.
                If Trim(ReceivedDate.Text).Length <> 0 And IsDate(ReceivedDate.Text) Then
                    ' CDate parses the same text on each of its six calls, using the current
                    ' culture, so all six parts describe one value.
                    DateString = Year(CDate(ReceivedDate.Text)) & "-" & Month(CDate(ReceivedDate.Text)) & "-" & Day(CDate(ReceivedDate.Text)) & " " & Hour(CDate(ReceivedDate.Text)) & ":" & Minute(CDate(ReceivedDate.Text)) & ":" & Second(CDate(ReceivedDate.Text))
                    Fields(21) = "ReceivedDate = '" & Trim(DateString) & "'"
                Else
                    Fields(22) = "ReceivedDate = NULL"
                End If


                If Trim(AvailabilityDate.Text).Length <> 0 And IsDate(AvailabilityDate.Text) Then
                    DateString = ""
                    DateString = Year(CDate(AvailabilityDate.Text)) & "-" & Month(CDate(AvailabilityDate.Text)) & "-" & Day(CDate(AvailabilityDate.Text)) & " " & Hour(CDate(AvailabilityDate.Text)) & ":" & Minute(CDate(AvailabilityDate.Text)) & ":" & Second(CDate(AvailabilityDate.Text))
                    Fields(23) = "Availability = '" & Trim(DateString) & "'"
                Else
                    ' Unlike text fields, a blank date is written as an unquoted NULL rather than
                    ' an empty string.
                    Fields(23) = "Availability = NULL"
                End If

                If Trim(DeployedDate.Text).Length <> 0 And IsDate(DeployedDate.Text) Then
                    DateString = ""
                    DateString = Year(CDate(DeployedDate.Text)) & "-" & Month(CDate(DeployedDate.Text)) & "-" & Day(CDate(DeployedDate.Text)) & " " & Hour(CDate(DeployedDate.Text)) & ":" & Minute(CDate(DeployedDate.Text)) & ":" & Second(CDate(DeployedDate.Text))
                    Fields(24) = "DeployDate = '" & Trim(DateString) & "'"
                Else
                    Fields(24) = "DeployDate = NULL"
                End If

                If Trim(ReturnDate.Text).Length <> 0 And IsDate(ReturnDate.Text) Then
                    DateString = ""
                    DateString = Year(CDate(ReturnDate.Text)) & "-" & Month(CDate(ReturnDate.Text)) & "-" & Day(CDate(ReturnDate.Text)) & " " & Hour(CDate(ReturnDate.Text)) & ":" & Minute(CDate(ReturnDate.Text)) & ":" & Second(CDate(ReturnDate.Text))
                    Fields(25) = "ReturnDate = '" & Trim(DateString) & "'"
                Else
                    Fields(25) = "ReturnDate = NULL"
                End If

                If Trim(DisposalDate.Text).Length <> 0 And IsDate(DisposalDate.Text) Then
                    DateString = ""
                    DateString = Year(CDate(DisposalDate.Text)) & "-" & Month(CDate(DisposalDate.Text)) & "-" & Day(CDate(DisposalDate.Text)) & " " & Hour(CDate(DisposalDate.Text)) & ":" & Minute(CDate(DisposalDate.Text)) & ":" & Second(CDate(DisposalDate.Text))
                    Fields(26) = "DisposalDate = '" & Trim(DateString) & "'"
                Else
                    Fields(26) = "DisposalDate = NULL"
                End If

                ' The four tier lists are each stored by displayed Text, so an empty selection
                ' writes Tier1 = '' and so on.
                If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
                    Fields(27) = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(27) = "Tier1 = ''"
                End If

                If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
                    Fields(28) = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(28) = "Tier2 = ''"
                End If

                If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
                    Fields(29) = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(29) = "Tier3 = ''"
                End If

                If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
                    Fields(30) = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(30) = "Tier4 = ''"
                End If

                'If we are inserting, we need to add the CreateDate.
                If DBID.Text = "" Then
                    ' CreateDate is set only when DBID is blank, that is, on the first save of a
                    ' record. Saves of an existing record leave that slot empty.
                    If Trim(Now).Length <> 0 And IsDate(Now) Then
                        DateString = ""
                        ' Now is read once into dtNow so all six parts come from one instant.
                        ' Reading Now for each part near 9:59:59 could give 9:59:0.
                        Dim dtNow As Date = Now
                        DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                        Fields(31) = "CreateDate = '" & Trim(DateString) & "'"
                    Else
                        Fields(31) = "CreateDate = NULL"
                    End If
                End If

                If Trim(Now).Length <> 0 And IsDate(Now) Then
                    DateString = ""
                    Dim dtNow As Date = Now
                    DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    ' LastModifiedDate is refreshed on every save, insert or update.
                    Fields(32) = "LastModifiedDate = '" & Trim(DateString) & "'"
                Else
                    Fields(32) = "LastModifiedDate = NULL"
                End If

                If Trim(AuditDate.Text).Length <> 0 And IsDate(AuditDate.Text) Then
                    DateString = ""
                    DateString = Year(CDate(AuditDate.Text)) & "-" & Month(CDate(AuditDate.Text)) & "-" & Day(CDate(AuditDate.Text)) & " " & Hour(CDate(AuditDate.Text)) & ":" & Minute(CDate(AuditDate.Text)) & ":" & Second(CDate(AuditDate.Text))
                    Fields(33) = "AuditDate = '" & Trim(DateString) & "'"
                Else
                    Fields(33) = "AuditDate = NULL"
                End If

                If Trim(Company.SelectedItem.Text).Length <> 0 Then
                    Fields(34) = "Company = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(34) = "Company = ''"
                End If

                If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
                    Fields(35) = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(35) = "BusinessUnit = ''"
                End If

                If Trim(AssetSite.SelectedItem.Text).Length <> 0 Then
                    Fields(36) = "Site = '" & Replace(Trim(AssetSite.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(36) = "Site = ''"
                End If

                ' Organization and Department are stored by name, not by the IDs the cascading
                ' list handlers place in each item's Value.
                If Trim(Organization.SelectedItem.Text).Length <> 0 Then
                    Fields(37) = "Organization = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(37) = "Organization = ''"
                End If

                If Trim(Department.SelectedItem.Text).Length <> 0 Then
                    Fields(38) = "Department = '" & Replace(Trim(Department.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(38) = "Department = ''"
                End If

                If Trim(Impact.SelectedItem.Text).Length <> 0 Then
                    Fields(39) = "Impact = '" & Replace(Trim(Impact.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(39) = "Impact = ''"
                End If

                If Trim(AssetClass.SelectedItem.Text).Length <> 0 Then
                    Fields(40) = "Class = '" & Replace(Trim(AssetClass.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(40) = "Class = ''"
                End If

                If Trim(AssetType.SelectedItem.Text).Length <> 0 Then
                    Fields(41) = "Type = '" & Replace(Trim(AssetType.SelectedItem.Text), "'", "''") & "'"
                Else
                    Fields(41) = "Type = ''"
                End If

                ' Submitter and LastModifiedBy both take the login ID. An update therefore also
                ' rewrites Submitter with the current user.
                CurrentSubmitter = Session("LoginID")

                Fields(42) = "Submitter = '" & Replace(Trim(CurrentSubmitter), "'", "''") & "'"
                Fields(43) = "LastModifiedBy = '" & Replace(Trim(CurrentSubmitter), "'", "''") & "'"

                DataAccess = CreateObject("EasyAccess.biz")
                ' EASave receives the table, the key column name and the whole 256-slot array;
                ' slots never filled stay Nothing. The returned key is kept in CurrentAssetDBID
                ' and shown in DBID.
                CurrentAssetDBID = DataAccess.EASave("Asset", "AssetID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBID.Text = CurrentAssetDBID
                DataAccess = Nothing

                DataAccess = CreateObject("EasyAccess.biz")
                ' Right after saving, the row's key is flipped to its negative: a returned 57
                ' becomes -57. The duplicate lookups above filter on AssetID < 0 so they match
                ' rows stored this way, while DBID keeps the positive value.
                CurrentDBID = DataAccess.EASQL("Update Asset Set AssetID = -" & CurrentAssetDBID & " Where AssetID = " & CurrentAssetDBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                DataAccess = Nothing

                'Update the Post Table so that subsequent submits do not reinsert if user hits the Save button
                Application.Lock()
                ' Locking Application state makes the timestamp and the submitter's session ID
                ' change together for all sessions. The session ID is read from the request
                ' collections under the ASP.NET_SessionID name.
                Application("AssetDBTimestamp") = Now()
                Application("AssetSubmitterSessionID") = Request("ASP.NET_SessionID")
                Application.UnLock()

                SourceID = DBID.Text
                SourceIDValue = Session("LoginID")

                'This command clears the page after user hits the save button
                Clear_Info()
                ' The page is cleared and reloaded. Redirect ends the request with a
                ' ThreadAbortException, which the handler below leaves without a message.
                Response.Redirect("PreDefinedAsset.aspx")

            End If

        End If
        ' Exit Sub keeps the normal path from running into the error handler.
        Exit Sub
' Double quotes in the error text are doubled and line breaks become spaces, so the description
' stays inside one VBScript string literal. A ThreadAbortException, as raised by
' Response.Redirect, shows no message.
ErrorHandler:
        'Have to handle errors mainly when the Tracing is not on.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
