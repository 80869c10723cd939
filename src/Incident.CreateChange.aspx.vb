Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Globalization

Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the Create Change button in two modes. When the button caption is no longer the
    ''' localized Create Change label, a change already exists and the click opens it. Otherwise the
    ''' click validates the contact fields, saves a new Change record, runs its notification, SLA,
    ''' task and approval checks, points the incident at the change, and records a parent/child
    ''' association before reloading this page.
    ''' </summary>
    Protected Sub CreateChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateChange.Click
        'Disable for debugging / Enable for live
        If Session("Tracing") = "False" Then
            ' Errors are trapped only when Tracing is exactly "False". They then jump to skip,
            ' which reloads Incident.aspx; with any other Tracing value, errors are not handled
            ' here.
            On Error GoTo skip
        End If

        If CreateChange.Text <> Application("Item")(Session("Language") & " Create Change") Then

            ' Opening an existing change needs only Read rights on Change. A denial also disables
            ' the button, so it stays disabled for the rest of this page's life.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permission to read Change Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                CreateChange.Enabled = False
                Exit Sub
            Else
                ' The incident's edits are saved first. ClearChangeDirtyData is then called on a
                ' new Biz.bizClass instance before leaving for the Change page.
                SaveDirtyData()
                'Get rid of the dirty data
                Dim cDirty As New Biz.bizClass
                cDirty.ClearChangeDirtyData()
                cDirty = Nothing

                Session.Remove("RecordLockChangeIDTryAndGetLock")
                ' The session value IncidentChangeID, not the ID shown in the caption, names the
                ' record Change.aspx should try to lock.
                Session.Add("RecordLockChangeIDTryAndGetLock", Session("IncidentChangeID"))
                Response.Redirect("Change.aspx")
            End If
        End If


        ' Creating a change needs Create rights on Change, checked separately from the Read check
        ' above.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permission to Create a Change Request.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            CreateChange.Enabled = False
            Exit Sub
        End If

        ' The array holds indexes 0 to 255. Only the indexes assigned below are filled, and index
        ' 34 is never set; entries skipped by the Nothing checks below stay Nothing.
        Dim arrFields(255)
        Dim c As New ADODB.Recordset
        Dim Resolved

        ' Checks run in a fixed order: first name, last name, phone, e-mail, summary. Only the
        ' first blank field is reported and focused. A value of spaces counts as blank because of
        ' Trim.
        If Trim(FirstName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please enter the Contacts First Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(FirstName)
            Exit Sub
        End If

        If Trim(LastName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please enter the Contacts Last Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(LastName)
            Exit Sub
        End If

        If Trim(Phone.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please enter the Contacts Phone Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Phone)
            Exit Sub
        End If

        If Trim(EMail.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please enter the Contacts E-Mail.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(EMail)
            Exit Sub
        End If

        If Trim(Summary.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please enter the Change Request Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Summary)
            Exit Sub
        End If

        Dim dontForce As Object = Session("ForceCategorization")
        ' Categorization is required only when ForceCategorization is exactly "Enabled". Then a
        ' blank Product text stops the save, and a Product list with no selected item raises an
        ' error instead.
        If dontForce = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " You must select a Categorization in order to save.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                SetFocus(Product)
                Exit Sub
            End If
        End If

        ' The contact's displayed text, not the list item value, is stored as ContactID.
        arrFields(0) = "ContactID = '" & Replace(ContactID.SelectedItem.Text, "'", "''") & "'"
        arrFields(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        arrFields(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        arrFields(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        arrFields(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        arrFields(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
        arrFields(6) = "ZipCode = '" & Replace(Zip.Text, "'", "''") & "'"
        If IsNothing(Priority.SelectedItem) = False Then
            Dim priorityValue As Decimal
            ' The priority text is parsed with invariant culture, so "2" gives Priority = 2 and
            ' "1,000.5" gives Priority = 1000.5. Any non-numeric text, such as "High", stores
            ' NULL. With no selected item, index 7 stays Nothing.
            If Trim(Priority.SelectedItem.Text) <> "" AndAlso Decimal.TryParse(Trim(Priority.SelectedItem.Text), NumberStyles.Number, CultureInfo.InvariantCulture, priorityValue) Then arrFields(7) = "Priority = " & priorityValue.ToString(CultureInfo.InvariantCulture) Else arrFields(7) = "Priority = NULL"
        End If
        ' A new change always starts in status New, with empty approval, type and risk fields.
        arrFields(8) = "Status = 'New'"
        arrFields(9) = "StatusReason = ''"
        arrFields(10) = "ApprovalPhase = ''"
        arrFields(11) = "ApprovalStatus = ''"
        arrFields(12) = "Type = ''"
        arrFields(13) = "Risk = ''"
        If IsNothing(Impact.SelectedItem) = False Then arrFields(14) = "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'" Else arrFields(14) = "Impact = ''"
        If IsNothing(Urgency.SelectedItem) = False Then arrFields(15) = "Urgency = '" & Replace(Urgency.SelectedItem.Text, "'", "''") & "'" Else arrFields(15) = "Urgency = ''"
        ' With no SLA selected, the record gets Default SLA and that text is also added to the SLA
        ' list; both statements after Else belong to the Else branch.
        If IsNothing(SLA.SelectedItem) = False Then arrFields(16) = "SLA = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'" Else arrFields(16) = "SLA = 'Default SLA'" : SLA.Items.Add("Default SLA")
        ' Each tier is stored only when its list has a selection. Blank text stores an empty
        ' string, and a missing selection leaves the array entry Nothing.
        If IsNothing(Product.SelectedItem) = False Then
            If Trim(Product.SelectedItem.Text) <> "" Then arrFields(17) = "Tier1 = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'" Else arrFields(17) = "Tier1 = ''"
        End If
        If IsNothing(Version.SelectedItem) = False Then
            If Trim(Version.SelectedItem.Text) <> "" Then arrFields(18) = "Tier2 = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'" Else arrFields(18) = "Tier2 = ''"
        End If
        If IsNothing(Platform.SelectedItem) = False Then
            If Trim(Platform.SelectedItem.Text) <> "" Then arrFields(19) = "Tier3 = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'" Else arrFields(19) = "Tier3 = ''"
        End If
        If IsNothing(Database.SelectedItem) = False Then
            If Trim(Database.SelectedItem.Text) <> "" Then arrFields(20) = "Tier4 = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'" Else arrFields(20) = "Tier4 = ''"
        End If
        arrFields(21) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        arrFields(22) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
        arrFields(23) = "EMail = '" & Replace(EMail.Text, "'", "''") & "'"
        arrFields(24) = "AssignedTo = ''"
        arrFields(25) = "AssignedToGroup = ''"
        arrFields(26) = "ChangeManager = ''"
        arrFields(27) = "Implementor = ''"
        arrFields(28) = "ImplementorGroup = ''"
        '30-APR-07 - uses fields from Company, BusinessUnit, Site, Organization and Department
        If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then arrFields(29) = "Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'" Else arrFields(29) = "Company = ''"
        ' Unlike the tier lists, the company and organization lists are read without a Nothing
        ' check, so a list with no selected item raises an error.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then arrFields(30) = "BusinessUnit = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'" Else arrFields(30) = "BusinessUnit = ''"
        If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then arrFields(31) = "Site = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'" Else arrFields(31) = "Site = ''"
        If Trim(Organization.SelectedItem.Text) <> "" Then arrFields(32) = "Organization = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'" Else arrFields(32) = "Organization = ''"
        If Trim(Department.SelectedItem.Text) <> "" Then arrFields(33) = "Department = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'" Else arrFields(33) = "Department = ''"

        ' The sequence is written unquoted, so it is accepted only when IsNumeric passes. For
        ' example, "12" gives Sequence = 12 and "abc" gives Sequence = Null.
        If Trim(Sequence.Text) <> "" And Not IsNothing(Sequence) And IsNumeric(Sequence.Text) Then
            arrFields(35) = "Sequence = " & Sequence.Text & ""
        Else
            arrFields(35) = "Sequence = " & "Null"
        End If
        arrFields(36) = "ChangeAssetID = ''"
        arrFields(37) = "PlannedEndDate = NULL"
        arrFields(38) = "PlannedStartDate = NULL"
        arrFields(39) = "ActualEndDate = NULL"
        arrFields(40) = "ActualStartDate = NULL"
        arrFields(41) = "PlannedDuration = NULL"
        arrFields(42) = "ActualDuration = NULL"
        arrFields(43) = "Duration = NULL"
        arrFields(44) = "CompletionDate = NULL"

        Dim dtNow As Date = Date.Now
        If Trim(Date.Now).Length <> 0 And IsDate(Date.Now) Then
            Dim strInsertDate As String = ""
            ' Each part is written without zero padding on a 24-hour clock. Month 3, day 5 at
            ' 9:07:03 becomes year-3-5 9:7:3.
            strInsertDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            arrFields(45) = "CreateDate = '" & Trim(strInsertDate) & "'"
        End If

        Dim sSaveDate As String = ""
        ' Uses the same dtNow, so LastModifiedDate equals CreateDate.
        sSaveDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        arrFields(46) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
        arrFields(47) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'" ' Added the ' at the end of the string.
        arrFields(48) = "LastModifiedDate = '" & Trim(sSaveDate) & "'"
        arrFields(49) = "CompletionType = ''"

        Dim UserID As String
        Dim LoginID As String
        Dim ModuleID As VariantType
        UserID = Session("LoginID")
        Dim Result As Object
        Result = CreateObject("EasyAccess.biz")
        ' EASave inserts the Change row keyed on ChangeID. Its return value is used below as the
        ' new change ID.
        Resolved = Result.EASave("Change", "ChangeID", arrFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result = Nothing
        CreateChange.Text = Application("Item")(Session("Language") & " Change") & Resolved
        If Session("Language") = "English" Then
            ' The tooltip is set only for English sessions; other languages keep whatever tooltip
            ' the button already had.
            CreateChange.ToolTip = "Click here to view Change " & Resolved & " created by this Incident"
        End If
        ' The lock makes the timestamp and the submitter's session ID change together for all
        ' requests reading Application state.
        Application.Lock()
        Application("ChangeDBTimestamp") = Now
        Application("ChangeSubmitterSessionID") = Request("ASP.NET_SessionID") ' This variable helps handle concurrency issues if someone open the same record from a different browser. So this variable IDs the user who created the record. 
        Application.UnLock()
        Session.Remove("RecordLockChangeID")
        Session.Add("RecordLockChangeID", Resolved)

        Dim bNotify As Boolean
        Dim ModuleIDLogonID As Object
        ' Resolved is reused for the return values of the calls below, so the new change ID is
        ' kept in ModuleIDLogonID from here on.
        ModuleIDLogonID = Resolved
        LoginID = Session("LoginID")

        Dim Result2 As Object
        Result2 = CreateObject("EasyAccess.biz")
        ' Notification, SLA, pre-defined task and pre-defined approval checks run in order on the
        ' new change. Each uses a fresh EasyAccess.biz object.
        bNotify = Result2.CheckNotificationCriteria(ModuleIDLogonID, LoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        'Check SLA
        Result2 = CreateObject("EasyAccess.biz")
        Resolved = Result2.checkSLA(ModuleIDLogonID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        'Check Pre-Defined Tasks
        Result2 = CreateObject("EasyAccess.biz")
        Resolved = Result2.checkPreDefinedTasks(ModuleIDLogonID, "Change", LoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        'Check Pre-Defined Approvals
        Result2 = CreateObject("EasyAccess.biz")
        Resolved = Result2.checkPreDefinedApprovals(ModuleIDLogonID, "Change", LoginID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        Session.Remove("RecordLockChangeID")
        ' The lock keys are set again from ModuleIDLogonID, which still holds the change ID after
        ' Resolved was overwritten.
        Session.Add("RecordLockChangeID", ModuleIDLogonID)
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Add("RecordLockChangeIDTryAndGetLock", ModuleIDLogonID)
        ModuleID = ModuleIDLogonID

        Result2 = CreateObject("BizClass.NET")
        ' Both IDs are concatenated unquoted, so each must hold numeric text for the update to
        ' parse.
        Resolved = Result2.EASQL("Update Incident Set EAModule = 'Change', EAModuleID = " & ModuleIDLogonID & " Where IncidentID = " & Session("RecordLockIncidentID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        ' ModuleID is declared as VariantType, so the incident ID text is converted to that
        ' numeric type; non-numeric text raises an error.
        ModuleID = IncidentID.Text
        LoginID = Session("LoginID")
        Result2 = CreateObject("BizClass.NET")
        ' After the incident now points to the change, its notification and SLA checks are run
        ' again through BizClass.NET.
        bNotify = Result2.CheckNotificationCriteria(ModuleID, LoginID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        'Check SLA
        Result2 = CreateObject("BizClass.NET")
        Resolved = Result2.checkSLA(ModuleID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Result2 = Nothing

        'Relate to Parent Incident
        'Forward Relationship
        Dim arrFieldsOut(255)
        ' The change is the primary side, typed Child, and the incident is the secondary side,
        ' typed Parent. The two descriptions name each side from its own point of view.
        arrFieldsOut(0) = "PrimaryAssociationType = 'Child'"
        arrFieldsOut(1) = "SecondaryAssociationType = 'Parent'"
        Dim strInsertDate2 As String
        strInsertDate2 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        arrFieldsOut(2) = "EAModuleID = " & ModuleIDLogonID
        arrFieldsOut(3) = "EAModule = 'Change'"
        arrFieldsOut(4) = "SecondaryDescription = 'Incident " & Session("RecordLockIncidentID") & " Related to Change " & ModuleIDLogonID & "'"
        arrFieldsOut(5) = "AssociatedEAModuleID = " & Session("RecordLockIncidentID")
        arrFieldsOut(6) = "AssociatedEAModule = 'Incident'"
        arrFieldsOut(7) = "PrimaryDescription = 'Change " & ModuleIDLogonID & " Related to Incident " & Session("RecordLockIncidentID") & "'"
        arrFieldsOut(8) = "Status = 'Current'"
        arrFieldsOut(9) = "Description = 'Incident to Change Parent / Child Relationship'"

        'Check for existing Relationship
        Dim Result3 As Object = CreateObject("EasyAccess.biz")
        ' The lookup asks for at most one row and matches Related To associations, not the
        ' Child/Parent pair built above.
        c = Result3.EAGet("Association", "AssociationID", "PrimaryAssociationType = 'Related To' And SecondaryAssociationType = 'Related To' And EAModule = 'Change' And EAModuleID = " & ModuleIDLogonID & " And AssociatedEAModuleID = " & Session("RecordLockIncidentID") & " And AssociatedEAModule = 'Incident' ", 1, "AssociationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If c.EOF = False Then
            c.Close()
            Result3 = Nothing
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " This Incident has already been Related to this Change.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Exit Sub skips the reload. The change has already been saved and the incident
            ' updated at this point.
            Exit Sub
        Else
            c.Close()
            Result3 = Nothing
            ' Submitter and CreateDate are added only when the association is actually saved.
            ' CreateDate uses the same dtNow as the change.
            arrFieldsOut(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            arrFieldsOut(11) = "CreateDate = '" & strInsertDate2 & "'"
            Result = CreateObject("EasyAccess.biz")
            Resolved = Result.EASave("Association", "AssociationID", arrFieldsOut, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Result = Nothing
        End If

skip:
        ' Reached after normal completion, or after a trapped error when Tracing is "False", so
        ' the incident page is reloaded.
        Response.Redirect("Incident.aspx")
    End Sub
End Class
