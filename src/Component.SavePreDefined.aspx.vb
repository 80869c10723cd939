Partial Public Class c
    Inherits System.Web.UI.Page

    Private Sub SavePreDefined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavePreDefined.Click
        ' With trapping on, a failure anywhere below, including inside EASave or EASQL, jumps to
        ' the handler at the end. The handler shows the error text in a message box, and the page
        ' is not redirected. With trapping off, the exception propagates out of the click handler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        '***********************************************************************************
        'Update the Object with the display data
        '***********************************************************************************
        Call SaveDirtyData()
        ' SaveDirtyData has already run before any check here, so the form's non-blank values are
        ' copied into session even when a date check below rejects the save and exits.
        Dim Success As Boolean
        ' Each slot holds one "Column = value" SQL fragment for EASave, and the array has 256
        ' slots (0 to 255). Only slots 0 to 3 and 6 to 41 are assigned below, and 40 and 41 only
        ' when LoginID is non-blank. Slots 4, 5 and 42 onward stay Nothing.
        Dim SetValues(255) As Object
        Dim SavedID As Object
        Dim COM As Object
        Dim tRS As New ADODB.Recordset
        ' Scratch buffer that is reused for each date string and then for the current timestamp,
        ' so each block rebuilds it before reading it.
        Dim SQLStr As String
        Dim Data As Object

        '-------------------------------------------
        ' get the date fields
        '-------------------------------------------

        If Not IsDate(ReceivedDate.Text) And Not (Trim(ReceivedDate.Text).Length = 0) And Not IsNothing(ReceivedDate.Text) Then
            ' A blank date passes this check and is later saved as NULL. Only non-blank text that
            ' IsDate rejects stops the save, with focus moved to the field. The shown text is
            ' looked up in Application under a key formed from the session language followed by
            ' the English sentence, and it is wrapped in a client-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Received Date is not a proper Date format. Please select using the calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(ReceivedDate)
            Exit Sub
        End If

        ' The checks run in a fixed order and each one exits, so each click reports only the first
        ' bad date among Received, Availability, Deployed, Return, Disposal and Audit.
        If Not IsDate(AvailabilityDate.Text) And Not (Trim(AvailabilityDate.Text).Length = 0) And Not IsNothing(AvailabilityDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Availability Date is not a proper Date format. Please select using the calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(AvailabilityDate)
            Exit Sub
        End If

        If Not IsDate(DeployedDate.Text) And Not (Trim(DeployedDate.Text).Length = 0) And Not IsNothing(DeployedDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Deployed Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(DeployedDate)
            Exit Sub
        End If

        If Not IsDate(ReturnDate.Text) And Not (Trim(ReturnDate.Text).Length = 0) And Not IsNothing(ReturnDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Return Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(ReturnDate)
            Exit Sub
        End If

        If Not IsDate(DisposalDate.Text) And Not (Trim(DisposalDate.Text).Length = 0) And Not IsNothing(DisposalDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Disposal Date is not a proper Date format. Please select using the calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(DisposalDate)
            Exit Sub
        End If

        ' AuditDate is validated last, even though its value is written near the end of the array
        ' in slot 37.
        If Not IsDate(AuditDate.Text) And Not (Trim(AuditDate.Text).Length = 0) And Not IsNothing(AuditDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Audit Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(AuditDate)
            Exit Sub
        End If

        '---------------------------------------------
        'add non selection values to array
        '---------------------------------------------
        If Trim(ComponentID.Text).Length <> 0 Then
            ' Text is trimmed and single quotes are doubled to stay inside the SQL literal, so an
            ' entry of " a'b " becomes Component = 'a''b'. A blank box writes an empty string
            ' here, not NULL.
            SetValues(0) = "Component = '" & Replace(Trim(ComponentID.Text), "'", "''") & "'"
        Else
            SetValues(0) = "Component = ''"
        End If

        If Trim(Comment.Text).Length <> 0 Then
            SetValues(1) = "Comments = '" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            SetValues(1) = "Comments = ''"
        End If

        If Trim(SerialNumber.Text).Length <> 0 Then
            SetValues(2) = "SerialNumber = '" & Replace(Trim(SerialNumber.Text), "'", "''") & "'"
        Else
            SetValues(2) = "SerialNumber = ''"
        End If

        If Trim(Model.Text).Length <> 0 Then
            SetValues(3) = "Model = '" & Replace(Trim(Model.Text), "'", "''") & "'"
        Else
            SetValues(3) = "Model = ''"
        End If

        '-------------------------------------------
        'add date values to array
        '-------------------------------------------

        If Not (Trim(ReceivedDate.Text).Length = 0) And IsDate(ReceivedDate.Text) Then
            SQLStr = ""
            ' IsDate and CDate read the text by the server's current culture. Parts are joined
            ' without zero padding, so a value with month 3, day 7 and time 9:05:00 yields "-3-7
            ' 9:5:0" after the year.
            SQLStr = CStr(Year(CDate(ReceivedDate.Text))) & "-" & CStr(Month(CDate(ReceivedDate.Text))) & "-" & CStr(Day(CDate(ReceivedDate.Text))) &
                   " " & CStr(Hour(CDate(ReceivedDate.Text))) & ":" & CStr(Minute(CDate(ReceivedDate.Text))) & ":" & CStr(Second(CDate(ReceivedDate.Text)))
            SetValues(6) = "ReceivedDate = '" & Trim(SQLStr) & "'"
        Else
            ' The earlier check already rejected non-blank invalid text, so reaching this branch
            ' means the box was blank, and the column is cleared to NULL rather than an empty
            ' string.
            SetValues(6) = "ReceivedDate = NULL"
        End If

        If Not (Trim(AvailabilityDate.Text).Length = 0) And IsDate(AvailabilityDate.Text) Then
            SQLStr = ""
            SQLStr = CStr(Year(CDate(AvailabilityDate.Text))) & "-" & CStr(Month(CDate(AvailabilityDate.Text))) & "-" & CStr(Day(CDate(AvailabilityDate.Text))) &
                   " " & CStr(Hour(CDate(AvailabilityDate.Text))) & ":" & CStr(Minute(CDate(AvailabilityDate.Text))) & ":" & CStr(Second(CDate(AvailabilityDate.Text)))
            SetValues(7) = "AvailabilityDate = '" & Trim(SQLStr) & "'"
        Else
            SetValues(7) = "AvailabilityDate = NULL"
        End If

        If Not (Trim(DeployedDate.Text).Length = 0) And IsDate(DeployedDate.Text) Then
            SQLStr = ""
            SQLStr = CStr(Year(CDate(DeployedDate.Text))) & "-" & CStr(Month(CDate(DeployedDate.Text))) & "-" & CStr(Day(CDate(DeployedDate.Text))) &
                   " " & CStr(Hour(CDate(DeployedDate.Text))) & ":" & CStr(Minute(CDate(DeployedDate.Text))) & ":" & CStr(Second(CDate(DeployedDate.Text)))
            SetValues(8) = "DeployedDate = '" & Trim(SQLStr) & "'"
        Else
            SetValues(8) = "DeployedDate = NULL"
        End If

        If Not (Trim(ReturnDate.Text).Length = 0) And IsDate(ReturnDate.Text) Then
            SQLStr = ""
            SQLStr = CStr(Year(CDate(ReturnDate.Text))) & "-" & CStr(Month(CDate(ReturnDate.Text))) & "-" & CStr(Day(CDate(ReturnDate.Text))) &
                   " " & CStr(Hour(CDate(ReturnDate.Text))) & ":" & CStr(Minute(CDate(ReturnDate.Text))) & ":" & CStr(Second(CDate(ReturnDate.Text)))
            SetValues(9) = "ReturnDate = '" & Trim(SQLStr) & "'"
        Else
            SetValues(9) = "ReturnDate = NULL"
        End If

        If Not (Trim(DisposalDate.Text).Length = 0) And IsDate(DisposalDate.Text) Then
            SQLStr = ""
            SQLStr = CStr(Year(CDate(DisposalDate.Text))) & "-" & CStr(Month(CDate(DisposalDate.Text))) & "-" & CStr(Day(CDate(DisposalDate.Text))) &
                   " " & CStr(Hour(CDate(DisposalDate.Text))) & ":" & CStr(Minute(CDate(DisposalDate.Text))) & ":" & CStr(Second(CDate(DisposalDate.Text)))
            SetValues(10) = "DisposalDate = '" & Trim(SQLStr) & "'"
        Else
            SetValues(10) = "DisposalDate = NULL"
        End If

        '---------------------------------------------
        ' Summary Space Fields
        '---------------------------------------------
        If Trim(ComponentName.Text).Length <> 0 Then
            SetValues(11) = "ComponentName = '" & Replace(Trim(ComponentName.Text), "'", "''") & "'"
        Else
            ' ComponentName is the only text field in this group that writes NULL when blank.
            ' Location, PartNumber and Version write an empty string instead.
            SetValues(11) = "ComponentName = NULL"
        End If

        If Trim(Location.Text).Length <> 0 Then
            SetValues(12) = "Location = '" & Replace(Trim(Location.Text), "'", "''") & "'"
        Else
            SetValues(12) = "Location = ''"
        End If

        If Trim(PartNumber.Text).Length <> 0 Then
            SetValues(13) = "PartNumber = '" & Replace(Trim(PartNumber.Text), "'", "''") & "'"
        Else
            SetValues(13) = "PartNumber = ''"
        End If

        If Trim(Version.Text).Length <> 0 Then
            SetValues(14) = "Version = '" & Replace(Trim(Version.Text), "'", "''") & "'"
        Else
            SetValues(14) = "Version = ''"
        End If

        ' MfgName and SupplierName store the displayed text of the chosen entry, which matches the
        ' text-only session keys SaveDirtyData uses for them.
        If Trim(MfgName.SelectedItem.Text).Length <> 0 Then
            SetValues(15) = "MfgName = '" & Replace(Trim(MfgName.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(15) = "MfgName = ''"
        End If

        If Trim(SupplierName.SelectedItem.Text).Length <> 0 Then
            SetValues(16) = "Supplier = '" & Replace(Trim(SupplierName.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(16) = "Supplier = ''"
        End If

        ' Tier1 to Tier3 store the trimmed display text. The category handlers fill each entry
        ' with the same text and value, so either would match.
        If Trim(Tier1.SelectedItem.Text).Length <> 0 Then
            SetValues(17) = "Tier1 = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(17) = "Tier1 = ''"
        End If

        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            SetValues(18) = "Tier2 = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(18) = "Tier2 = ''"
        End If

        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            SetValues(19) = "Tier3 = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(19) = "Tier3 = ''"
        End If

        ' Tier4 is checked for Nothing because the Tier3 handler can clear it to no items at all.
        ' In that case the column is written as an empty string.
        If Not IsNothing(Tier4.SelectedItem) Then
            If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
                SetValues(20) = "Tier4 = '" & Replace(Trim(Tier4.SelectedItem.Text), "'", "''") & "'"
            Else
                SetValues(20) = "Tier4 = ''"
            End If
        Else
            SetValues(20) = "Tier4 = ''"
        End If

        If Trim(AssetID.SelectedItem.Text).Length <> 0 Then
            ' The test reads the entry's text but the column gets its Value. An entry with visible
            ' text and a blank value therefore writes an empty string.
            SetValues(21) = "ComponentAssetID = '" & Replace(Trim(AssetID.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(21) = "ComponentAssetID = ''"
        End If

        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            SetValues(22) = "Status = '" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(22) = "Status = ''"
        End If

        If Trim(StatusReason.SelectedItem.Text).Length <> 0 Then
            SetValues(23) = "StatusReason = '" & Replace(Trim(StatusReason.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(23) = "StatusReason = ''"
        End If

        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            ' Priority writes the display text, unlike Status, StatusReason, Impact, Class, Type,
            ' Supported and OwnershipType, which write the entry's Value.
            SetValues(24) = "Priority = '" & Replace(Trim(Priority.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(24) = "Priority = ''"
        End If

        If Trim(Impact.SelectedItem.Text).Length <> 0 Then
            SetValues(25) = "Impact = '" & Replace(Trim(Impact.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(25) = "Impact = ''"
        End If

        If Trim(ComponentClass.SelectedItem.Text).Length <> 0 Then
            SetValues(26) = "Class = '" & Replace(Trim(ComponentClass.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(26) = "Class = ''"
        End If

        ' Type is bracketed because it is a Visual Basic keyword, so the bare name cannot be used
        ' as an identifier here.
        If Trim([Type].SelectedItem.Text).Length <> 0 Then
            SetValues(27) = "Type = '" & Replace(Trim([Type].SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(27) = "Type = ''"
        End If

        If Trim(Supported.SelectedItem.Text).Length <> 0 Then
            SetValues(28) = "Supported = '" & Replace(Trim(Supported.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(28) = "Supported = ''"
        End If

        If Trim(OwnershipType.SelectedItem.Text).Length <> 0 Then
            SetValues(29) = "OwnershipType = '" & Replace(Trim(OwnershipType.SelectedItem.Value), "'", "''") & "'"
        Else
            SetValues(29) = "OwnershipType = ''"
        End If

        ' The location lists (Company, BusinessUnit, Site, Organization, Department) and
        ' AssignedTo write display text, in the same way SaveDirtyData keeps their text.
        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            SetValues(30) = "Company = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(30) = "Company = ''"
        End If

        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            SetValues(31) = "BusinessUnit = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(31) = "BusinessUnit = ''"
        End If

        If Trim(ComponentSite.SelectedItem.Text).Length <> 0 Then
            SetValues(32) = "Site = '" & Replace(Trim(ComponentSite.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(32) = "Site = ''"
        End If

        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            SetValues(33) = "Organization = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(33) = "Organization = ''"
        End If

        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            SetValues(34) = "Department = '" & Replace(Trim(Department.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(34) = "Department = ''"
        End If

        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            SetValues(35) = "AssignedTo = '" & Replace(Trim(AssignedTo.SelectedItem.Text), "'", "''") & "'"
        Else
            SetValues(35) = "AssignedTo = ''"
        End If

        If Trim(TagNumber.Text).Length <> 0 Then
            SetValues(36) = "TagNumber = '" & Replace(Trim(TagNumber.Text), "'", "''") & "'"
        Else
            SetValues(36) = "TagNumber = ''"
        End If

        ' AuditDate follows the same rule as the other dates: valid text becomes a year-month-day
        ' string, and blank text becomes NULL.
        If Not (Trim(AuditDate.Text).Length = 0) And IsDate(AuditDate.Text) Then
            SQLStr = ""
            SQLStr = CStr(Year(CDate(AuditDate.Text))) & "-" & CStr(Month(CDate(AuditDate.Text))) & "-" & CStr(Day(CDate(AuditDate.Text))) &
                   " " & CStr(Hour(CDate(AuditDate.Text))) & ":" & CStr(Minute(CDate(AuditDate.Text))) & ":" & CStr(Second(CDate(AuditDate.Text)))
            SetValues(37) = "AuditDate = '" & Trim(SQLStr) & "'"
        Else
            SetValues(37) = "AuditDate = NULL"
        End If

        '---------------------------------------------
        'finally put the adate modified in there
        '---------------------------------------------
        SQLStr = ""
        ' The server clock is read once, so CreateDate and LastModifiedDate get the identical
        ' string, with the same unpadded layout as the form dates.
        Dim dtNow As Date = DateTime.Now
        SQLStr = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) &
               " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
        SetValues(38) = "CreateDate = '" & Trim(SQLStr) & "'"
        SetValues(39) = "LastModifiedDate = '" & Trim(SQLStr) & "'"
        ' When LoginID is blank, Submitter and LastModifiedBy are not set, and slots 40 and 41
        ' stay Nothing. Quotes in the ID are doubled before trimming.
        If Trim(Session("LoginID")).Length <> 0 Then
            Data = Trim(Session("LoginID"))
            SetValues(40) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"     'used as created by
            SetValues(41) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If


        '*****************************************************************************
        'save the data to the record
        '*****************************************************************************
        COM = CreateObject("EasyAccess.biz")
        ' EASave is given the table name, its key column and the fragment array, and returns the
        ' new record's ID. That ID is concatenated straight into the next statement.
        SavedID = COM.EASave("Component", "ComponentID", SetValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        COM = Nothing

        '******************************************************************************
        'FIX THE DANG COMPONENT ID THAT MY SUPERIORS MAKE ME DO
        '******************************************************************************
        COM = CreateObject("EasyAccess.biz")
        ' The key of the row just saved is replaced with its negative. For example, SavedID 42
        ' produces "Update Component Set ComponentID = -42 Where ComponentID = 42". SavedID is
        ' inserted unquoted, so it must be numeric for the statement to parse.
        Success = COM.EASQL("Update Component Set ComponentID = -" & SavedID & " Where ComponentID = " & SavedID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        COM = Nothing

        ' Redirect ends the request by raising ThreadAbortException. With trapping on, that
        ' exception lands in the handler below, which ignores it.
        Response.Redirect("PreDefinedComponent.aspx")
        Exit Sub
ErrorHandler:
        ' Quotes in the description are doubled, and CR and LF are replaced by spaces, so the
        ' message stays one valid VBScript string literal on a single line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
