' Validates a component form, builds column assignments from its controls, and saves the record
' through a late-bound COM object, inserting when DBID is blank and updating otherwise. The
' handler first checks that the Component ID is present, that every date box holds either nothing
' or a parseable date, and, when the session forces it, that a first-tier categorization is
' chosen. Each failed check writes a VBScript message box into the ErrorMessage label, moves focus
' to the field and stops. On success it fills tmpArray with "Column = value" fragments, calls the
' save or update method, runs notification and SLA checks, stamps application-wide change markers,
' refreshes the session keys and redirects back to Component.aspx.
Imports System.Configuration.ConfigurationManager
Imports System.Web.UI.WebControls
Partial Class c
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs on postback of the save button; only one of the validation branches or the save branch
    ''' executes per click.
    ''' </summary>
    Private Sub SaveComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveComponent.Click
        If Session("Tracing") = "False" Then
            ' When tracing is off, any runtime error in this handler jumps to L0 and the handler
            ' ends by showing the error description. When tracing is on, errors propagate instead.
            On Error GoTo L0
        End If
        ' Runs before any validation, so it happens even when a check below rejects the input.
        SaveDirtyData()
        Dim tmpDBID As Object
        ' Holds up to 256 fragments (indices 0 to 255); each filled slot is a complete "Column =
        ' value" text, and slots this handler never assigns stay Nothing.
        Dim tmpArray(255) As Object
        Dim ComponentInsertResult As Object
        Dim tmpObject As Object
        Dim tmpSQLString As String
        Dim ReceivedDateSQL As String
        Dim criteriaFound As Boolean
        Dim tempID As Object
        Dim tempLoginID As String
        Dim tmpRS As ADODB.Recordset = New ADODB.Recordset
        ' Messages are looked up in Application by the session language followed by the English
        ' text, so a language of "EN" reads the key "EN Please enter the Component ID.".
        If ComponentID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please enter the Component ID.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(ComponentID)
        ElseIf Not IsDate(ReceivedDate.Text) And Trim(ReceivedDate.Text).Length And Not IsNothing(ReceivedDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Received Date is not a proper Date format. Please select using the calendar.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(ReceivedDate)
        ElseIf Not IsDate(AvailabilityDate.Text) And Trim(AvailabilityDate.Text).Length And Not IsNothing(AvailabilityDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Availability Date is not a proper Date format. Please select using the calendar.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(AvailabilityDate)
        ElseIf Not IsDate(DeployedDate.Text) And Trim(DeployedDate.Text).Length And Not IsNothing(DeployedDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Deployed Date is not a proper Date format. Please select using the Calendar.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(DeployedDate)
        ElseIf Not IsDate(ReturnDate.Text) And Trim(ReturnDate.Text).Length And Not IsNothing(ReturnDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Return Date is not a proper Date format. Please select using the Calendar.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(ReturnDate)
        ElseIf Not IsDate(DisposalDate.Text) And Trim(DisposalDate.Text).Length And Not IsNothing(DisposalDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Disposal Date is not a proper Date format. Please select using the calendar.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(DisposalDate)
        ElseIf Not IsDate(AuditDate.Text) And Trim(AuditDate.Text).Length And Not IsNothing(AuditDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(AuditDate)
        ElseIf Session("ForceCategorization") = "Enabled" AndAlso Trim(Tier1.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must select a Categorization in order to save.") & """" + _
            ", vbInformation, """ & Session("MsgBoxTitle") & """" + "</script>"
            SetFocus(Tier1)
        Else
            ' A nonzero trimmed length counts as true; text is trimmed and every single quote is
            ' doubled so the value sits inside one quoted SQL literal, so O'Neil becomes
            ' 'O''Neil'.
            If Trim(ComponentID.Text).Length Then
                tmpArray(0) = "Component = '" & Replace(Trim(ComponentID.Text), "'", "''") & "'"
            Else
                tmpArray(0) = "Component = ''"
            End If
            If Trim(Comment.Text).Length Then
                tmpArray(1) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
            Else
                tmpArray(1) = "Comments = ''"
            End If
            If Trim(SerialNumber.Text).Length Then
                tmpArray(2) = "SerialNumber = '" & Replace(Trim(SerialNumber.Text), "'", "''") & "'"
            Else
                tmpArray(2) = "SerialNumber = ''"
            End If
            If Trim(Model.Text).Length Then
                tmpArray(3) = "Model = '" & Replace(Trim(Model.Text), "'", "''") & "'"
            Else
                tmpArray(3) = "Model = ''"
            End If
            ' The date is re-read with CDate for each part and written as year-month-day
            ' hour:minute:second without zero padding, so a time of 2:05:09 PM becomes 14:5:9; the
            ' result follows how CDate reads the text under the current culture.
            If Trim(ReceivedDate.Text).Length And IsDate(ReceivedDate.Text) Then
                ReceivedDateSQL = ""
                ReceivedDateSQL = Year(CDate(ReceivedDate.Text)) & "-" & Month(CDate(ReceivedDate.Text)) & "-" & Day(CDate(ReceivedDate.Text)) & " " & Hour(CDate(ReceivedDate.Text)) & ":" & Minute(CDate(ReceivedDate.Text)) & ":" & Second(CDate(ReceivedDate.Text))
                ' The assembled date text is wrapped in single quotes as a literal; a blank or
                ' unparseable box takes the NULL branch instead.
                tmpArray(6) = "ReceivedDate = '" & Trim(ReceivedDateSQL) & "'"
            Else
                tmpArray(6) = "ReceivedDate = NULL"
            End If
            If Trim(AvailabilityDate.Text).Length And IsDate(AvailabilityDate.Text) Then
                ReceivedDateSQL = ""
                ReceivedDateSQL = Year(CDate(AvailabilityDate.Text)) & "-" & Month(CDate(AvailabilityDate.Text)) & "-" & Day(CDate(AvailabilityDate.Text)) & " " & Hour(CDate(AvailabilityDate.Text)) & ":" & Minute(CDate(AvailabilityDate.Text)) & ":" & Second(CDate(AvailabilityDate.Text))
                tmpArray(7) = "AvailabilityDate = '" & Trim(ReceivedDateSQL) & "'"
            Else
                tmpArray(7) = "AvailabilityDate = NULL"
            End If
            If Trim(DeployedDate.Text).Length And IsDate(DeployedDate.Text) Then
                ReceivedDateSQL = ""
                ReceivedDateSQL = Year(CDate(DeployedDate.Text)) & "-" & Month(CDate(DeployedDate.Text)) & "-" & Day(CDate(DeployedDate.Text)) & " " & Hour(CDate(DeployedDate.Text)) & ":" & Minute(CDate(DeployedDate.Text)) & ":" & Second(CDate(DeployedDate.Text))
                tmpArray(8) = "DeployedDate = '" & Trim(ReceivedDateSQL) & "'"
            Else
                tmpArray(8) = "DeployedDate = NULL"
            End If
            If Trim(ReturnDate.Text).Length And IsDate(ReturnDate.Text) Then
                ReceivedDateSQL = ""
                ReceivedDateSQL = Year(CDate(ReturnDate.Text)) & "-" & Month(CDate(ReturnDate.Text)) & "-" & Day(CDate(ReturnDate.Text)) & " " & Hour(CDate(ReturnDate.Text)) & ":" & Minute(CDate(ReturnDate.Text)) & ":" & Second(CDate(ReturnDate.Text))
                tmpArray(9) = "ReturnDate = '" & Trim(ReceivedDateSQL) & "'"
            Else
                tmpArray(9) = "ReturnDate = NULL"
            End If
            If Trim(DisposalDate.Text).Length And IsDate(DisposalDate.Text) Then
                ReceivedDateSQL = ""
                ReceivedDateSQL = Year(CDate(DisposalDate.Text)) & "-" & Month(CDate(DisposalDate.Text)) & "-" & Day(CDate(DisposalDate.Text)) & " " & Hour(CDate(DisposalDate.Text)) & ":" & Minute(CDate(DisposalDate.Text)) & ":" & Second(CDate(DisposalDate.Text))
                tmpArray(10) = "DisposalDate = '" & Trim(ReceivedDateSQL) & "'"
            Else
                tmpArray(10) = "DisposalDate = NULL"
            End If
            ' Unlike the other text boxes, a blank component name is stored as NULL rather than an
            ' empty string.
            If Trim(ComponentName.Text).Length Then
                tmpArray(11) = "ComponentName = '" & Replace(Trim(ComponentName.Text), "'", "''") & "'"
            Else
                tmpArray(11) = "ComponentName = NULL"
            End If
            If Trim(Location.Text).Length Then
                tmpArray(12) = "Location = '" & Replace(Trim(Location.Text), "'", "''") & "'"
            Else
                tmpArray(12) = "Location = ''"
            End If
            If Trim(PartNumber.Text).Length Then
                tmpArray(13) = "PartNumber = '" & Replace(Trim(PartNumber.Text), "'", "''") & "'"
            Else
                tmpArray(13) = "PartNumber = ''"
            End If
            If Trim(Version.Text).Length Then
                tmpArray(14) = "Version = '" & Replace(Trim(Version.Text), "'", "''") & "'"
            Else
                tmpArray(14) = "Version = ''"
            End If
            ' Drop-down fields read SelectedItem directly, so each list must have a selected item
            ' or this line raises an error and control passes to L0 when tracing is off.
            If Trim(MfgName.SelectedItem.Text).Length Then
                tmpArray(15) = "MfgName = '" & Replace(Trim(MfgName.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(15) = "MfgName = ''"
            End If
            If Trim(SupplierName.SelectedItem.Text).Length Then
                tmpArray(16) = "Supplier = '" & Replace(Trim(SupplierName.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(16) = "Supplier = ''"
            End If
            If Trim(Tier1.SelectedItem.Text).Length Then
                tmpArray(17) = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(17) = "Tier1 = ''"
            End If
            If Trim(Tier2.SelectedItem.Text).Length Then
                tmpArray(18) = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(18) = "Tier2 = ''"
            End If
            If Trim(Tier3.SelectedItem.Text).Length Then
                tmpArray(19) = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(19) = "Tier3 = ''"
            End If
            ' Tier4 is the only list whose SelectedItem is checked for Nothing first; with no
            ' selection it is stored as an empty string.
            If Not IsNothing(Tier4.SelectedItem) Then
                If Trim(Tier4.SelectedItem.Text).Length Then
                    tmpArray(20) = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Text), "'", "''") & "'"
                Else
                    tmpArray(20) = "Tier4 = ''"
                End If
            Else
                tmpArray(20) = "Tier4 = ''"
            End If
            ' Emptiness is judged on the item's Text, but the stored value is the item's Value, so
            ' an item shown blank is saved as '' even if its Value is not empty.
            If Trim(AssetID.SelectedItem.Text).Length Then
                tmpArray(21) = "ComponentAssetID = '" & Replace(Trim(AssetID.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(21) = "ComponentAssetID = ''"
            End If
            If Trim(Status.SelectedItem.Text).Length Then
                tmpArray(22) = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(22) = "Status = ''"
            End If
            If Trim(StatusReason.SelectedItem.Text).Length Then
                tmpArray(23) = "StatusReason = '" & Replace(Trim(StatusReason.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(23) = "StatusReason = ''"
            End If
            ' Priority, like Company, BusinessUnit, Site, Organization, Department and AssignedTo,
            ' stores the displayed Text, whereas Status, Impact, Class, Type, Supported and
            ' OwnershipType store the Value.
            If Trim(Priority.SelectedItem.Text).Length Then
                tmpArray(24) = "Priority = '" & Replace(Trim(Priority.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(24) = "Priority = ''"
            End If
            If Trim(Impact.SelectedItem.Text).Length Then
                tmpArray(25) = "Impact = '" & Replace(Trim(Impact.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(25) = "Impact = ''"
            End If
            If Trim(ComponentClass.SelectedItem.Text).Length Then
                tmpArray(26) = "Class = '" & Replace(Trim(ComponentClass.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(26) = "Class = ''"
            End If
            If Trim(Type.SelectedItem.Text).Length Then
                tmpArray(27) = "Type = '" & Replace(Trim(Type.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(27) = "Type = ''"
            End If
            If Trim(Supported.SelectedItem.Text).Length Then
                tmpArray(28) = "Supported = '" & Replace(Trim(Supported.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(28) = "Supported = ''"
            End If
            If Trim(OwnershipType.SelectedItem.Text).Length Then
                tmpArray(29) = "OwnershipType = '" & Replace(Trim(OwnershipType.SelectedItem.Value), "'", "''") & "'"
            Else
                tmpArray(29) = "OwnershipType = ''"
            End If
            If Trim(Company.SelectedItem.Text).Length Then
                tmpArray(30) = "Company = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(30) = "Company = ''"
            End If
            If Trim(BusinessUnit.SelectedItem.Text).Length Then
                tmpArray(31) = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(31) = "BusinessUnit = ''"
            End If
            If Trim(ComponentSite.SelectedItem.Text).Length Then
                tmpArray(32) = "Site = '" & Replace(Trim(ComponentSite.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(32) = "Site = ''"
            End If
            If Trim(Organization.SelectedItem.Text).Length Then
                tmpArray(33) = "Organization = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(33) = "Organization = ''"
            End If
            If Trim(Department.SelectedItem.Text).Length Then
                tmpArray(34) = "Department = '" & Replace(Trim(Department.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(34) = "Department = ''"
            End If
            If Trim(AssignedTo.SelectedItem.Text).Length Then
                tmpArray(35) = "AssignedTo = '" & Replace(Trim(AssignedTo.SelectedItem.Text), "'", "''") & "'"
            Else
                tmpArray(35) = "AssignedTo = ''"
            End If
            If Trim(TagNumber.Text).Length Then
                tmpArray(36) = "TagNumber = '" & Replace(Trim(TagNumber.Text), "'", "''") & "'"
            Else
                tmpArray(36) = "TagNumber = ''"
            End If
            If Trim(AuditDate.Text).Length And IsDate(AuditDate.Text) Then
                ReceivedDateSQL = ""
                ReceivedDateSQL = Year(CDate(AuditDate.Text)) & "-" & Month(CDate(AuditDate.Text)) & "-" & Day(CDate(AuditDate.Text)) & " " & Hour(CDate(AuditDate.Text)) & ":" & Minute(CDate(AuditDate.Text)) & ":" & Second(CDate(AuditDate.Text))
                tmpArray(37) = "AuditDate = '" & Trim(ReceivedDateSQL) & "'"
            Else
                tmpArray(37) = "AuditDate = NULL"
            End If
            ' A blank DBID means the record has not been saved yet, so this branch inserts.
            If DBID.Text = "" Then
                ReceivedDateSQL = ""
                Dim dtNow As Date = Now
                ' One timestamp taken from Now feeds both CreateDate and LastModifiedDate, so a
                ' new record starts with equal values.
                ReceivedDateSQL = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                tmpArray(38) = "CreateDate = '" & Trim(ReceivedDateSQL) & "'"
                tmpArray(39) = "LastModifiedDate = '" & Trim(ReceivedDateSQL) & "'"
                ' Submitter and LastModifiedBy are only set when the session login is non-blank;
                ' otherwise their slots stay Nothing.
                If Trim(CStr(Session("LoginID"))).Length Then
                    tempLoginID = Trim(CStr(Session("LoginID")))
                    tmpArray(40) = "Submitter = '" & Trim(Replace(CStr(Session("LoginID")), "'", "''")) & "'"
                    tmpArray(41) = "LastModifiedBy = '" & Trim(Replace(CStr(Session("LoginID")), "'", "''")) & "'"
                End If
                ' A fresh late-bound COM instance is created for each call and released by setting
                ' the variable to Nothing afterwards.
                tmpObject = CreateObject("EasyAccess.biz")
                'ComponentID
                ComponentInsertResult = tmpObject.EASave("Component", "ComponentID", tmpArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                tmpObject = Nothing
                ' Storing the returned key in DBID means the SLA check below and any later click
                ' take the update branch.
                DBID.Text = ComponentInsertResult
                'ComponentID
                Session.Remove("RecordLockComponentID")
                ' Both lock keys are replaced (Remove then Add) with the new key so the session
                ' holds the lock entry for the record just created.
                Session.Add("RecordLockComponentID", ComponentInsertResult)
                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", ComponentInsertResult)
                Session.Remove("ComponentID")
                ' This value is replaced again after the SLA check with the key returned by the
                ' save call.
                Session.Add("ComponentID", ComponentID.Text)
                ' <---------------------------------------------------------------------
                ' Check NotificationCriteria settings for Categorization change.
                tempLoginID = Replace(CStr(Session("LoginID")), "'", "''")
                tmpObject = CreateObject("EasyAccess.biz")
                'ComponentID
                criteriaFound = tmpObject.CheckNotificationCriteria(ComponentID.Text, tempLoginID, "Component", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                tmpObject = Nothing
            Else
                ReceivedDateSQL = ""
                Dim dtNow As Date = Now
                ReceivedDateSQL = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                ' Only the modification time and user are written on update; slots 38 and 40 stay
                ' Nothing, so CreateDate and Submitter are not part of the update fragments.
                tmpArray(39) = "LastModifiedDate = '" & Trim(ReceivedDateSQL) & "'"
                If Trim(CStr(Session("LoginID"))).Length Then
                    tmpArray(41) = "LastModifiedBy = '" & Trim(Replace(CStr(Session("LoginID")), "'", "''")) & "'"
                End If
                ' Val takes the leading numeric part of DBID, so "42" gives "ComponentID = 42" and
                ' text starting with a non-digit gives 0.
                tmpSQLString = "ComponentID = " & Val(DBID.Text)
                tempLoginID = Replace(CStr(Session("LoginID")), "'", "''")
                tmpDBID = DBID.Text
                tmpObject = CreateObject("EasyAccess.biz")
                'ComponentID
                ComponentInsertResult = tmpObject.EAUpdate(tmpDBID, "Component", tmpSQLString, tempLoginID, tmpArray, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                tmpObject = Nothing
                Session.Remove("RecordLockComponentID")
                ' The lock keys are refreshed with the existing key, keeping the session's lock on
                ' the record being edited.
                Session.Add("RecordLockComponentID", tmpDBID)
                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", tmpDBID)
                ' <---------------------------------------------------------------------
                ' Check NotificationCriteria settings for Categorization change.
                tmpObject = CreateObject("EasyAccess.biz")
                'ComponentID
                criteriaFound = tmpObject.CheckNotificationCriteria(ComponentID.Text, tempLoginID, "Component", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                tmpObject = Nothing
            End If
            ' At this point DBID holds either the key returned by the insert or the existing key,
            ' so the SLA check always targets the saved record.
            tempID = DBID.Text
            'SLA Module
            Dim tmpObject1 As Object = CreateObject("EasyAccess.biz")
            criteriaFound = tmpObject1.checkSLA(tempID, "Component", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            tmpObject1 = Nothing
            'SLA Module
            ' <---------------------------------------------------------------------
            Application.Lock()
            ' Records when a component was last saved, application-wide.
            Application("ComponentDBTimestamp") = Now
            ' Request's default lookup also searches cookies, so this stores the saving browser's
            ' ASP.NET session cookie value alongside the timestamp.
            Application("ComponentSubmitterSessionID") = Request("ASP.NET_SessionID")
            Application.UnLock()
            ' The button caption is switched to the localized "Modify" text, using the same
            ' language-prefixed lookup as the messages.
            SaveComponent.Text = Application.Item(Session("Language") & " Modify")
            Session.Remove("ComponentID")
            ' Session("ComponentID") ends up holding the return value of whichever save or update
            ' call ran, and CurrentComponent holds the user-entered ID.
            Session.Add("ComponentID", ComponentInsertResult)
            Session.Remove("CurrentComponent")
            Session.Add("CurrentComponent", ComponentID.Text)
            ' Response.Redirect ends the request by aborting the thread, which is why the error
            ' target ignores ThreadAbortException.
            Response.Redirect("Component.aspx")
        End If
        ' Keeps the normal path, including every validation branch, from falling into the error
        ' target.
        Exit Sub
' This is the error target. Reaching it shows the error description in a message box.
L0:
        ' Double quotes in the description are doubled and line breaks become spaces so the text
        ' fits one VBScript string literal; a thread abort from the redirect is passed over so it
        ' shows no message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """" + _
        ", vbCritical, """ & Session("MsgBoxTitle") & """" + "</script>"
    End Sub

End Class
