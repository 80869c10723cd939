Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the project shown on the page and then reloads the page. It validates the name and the
    ''' dates first. It then turns each control into a "Column = value" string in
    ''' NotNullProjectFields. When DBID is blank it inserts a categorization, the project and any
    ''' missing player and committee groups. Otherwise it updates the existing row and relinks any
    ''' newly chosen group. Both paths then run the notification and SLA checks, stamp the shared
    ''' timestamp and redirect.
    ''' </summary>
    Private Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Save.Click
        ' When tracing is off, any runtime error jumps to CheckSave, where it is shown in a
        ' message box. When tracing is on, errors propagate to the caller.
        If Session("Tracing") = "False" Then On Error GoTo CheckSave

        'Force Login if the session has expired
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the response by raising ThreadAbortException. With the error
            ' handler active, that exception lands at CheckSave, which ignores it, so nothing
            ' below runs for an expired session.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Validate Input Dates
        If Trim(Name.Text).Length = 0 Then
            ' Each message is looked up in Application under the session language prefix plus the
            ' English sentence. It is emitted as a client-side VBScript MsgBox through the
            ' ErrorMessage label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter a Project Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            SetFocus(Name)
            Exit Sub
        End If
        ' A blank date is allowed and is later saved as NULL. A non-blank one must pass IsDate.
        ' Each check exits at the first failure, so only one message is shown per click.
        If ProposedStart.Text <> "" And Not IsDate(ProposedStart.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Proposed Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If ActualStart.Text <> "" And Not IsDate(ActualStart.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If ProposedEnd.Text <> "" And Not IsDate(ProposedEnd.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Proposed End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If ActualEnd.Text <> "" And Not IsDate(ActualEnd.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Actual End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Deadline.Text <> "" And Not IsDate(Deadline.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Deadline Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If AuditDate.Text <> "" And Not IsDate(AuditDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Audit Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Declare local variables
        Dim LastModifiedBy As String
        ' Each filled slot holds one SQL assignment string such as "Status = 'Open'". Slots that
        ' are never assigned stay Nothing, including 17, 19, 21, 23 and 25. The whole array is
        ' passed to EASave or EAUpdate.
        Dim NotNullProjectFields(255) As Object
        Dim MyRecordset As New ADODB.Recordset
        ' Holds the assignment strings for the new Categorizations row, filled in slots 0 to 5 on
        ' the insert path only.
        Dim MyArray(255) As Object
        Dim MyBizObject As Object
        Dim Pkey As Long
        Dim ReturnValue As Object
        Dim SelectList As Object
        Dim IsDeleted As Object
        Dim SQLQuery As String
        Dim ProjectID As Object
        Dim WhereClause As String
        Dim ModifiedBy As String
        ' Receives the key of a newly created group and is reused for the players group and then
        ' the committee group.
        Dim RecordNo As Integer

        'Build Null Arrays
        NotNullProjectFields(0) = "ProjectName" & " = " & "'" & Replace(Trim(Name.Text), "'", "''") & "'"
        ' The test is on the item's Text, but the value stored is the item's Value. A blank
        ' selection writes an empty string rather than leaving the column out of the array.
        If Trim(Status.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(1) = "Status" & " = " & "'" & Replace(Trim(Status.SelectedItem.Value), "'", "''") & "'"
        Else
            NotNullProjectFields(1) = "Status = ''"
        End If

        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(2) = "Priority" & " = " & "'" & Replace(Trim(Priority.SelectedItem.Value), "'", "''") & "'"
        Else
            NotNullProjectFields(2) = "Priority = ''"
        End If

        If Trim(Location.Text).Length <> 0 Then
            NotNullProjectFields(3) = "Location" & " = " & "'" & Replace(Trim(Location.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(3) = "Location = ''"
        End If
        If Trim(Impact.SelectedItem.Text).Length <> 0 Then
            ' Unlike Status, Priority, SLA and AssignedTo, Impact stores the item's Text, as do
            ' Owner, Manager, the tiers and ProjectType.
            NotNullProjectFields(4) = "Impact" & " = " & "'" & Replace(Trim(Impact.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(4) = "Impact = ''"
        End If
        If Trim(Comment.Text).Length <> 0 Then
            NotNullProjectFields(5) = "Comments" & " = " & "'" & Replace(Trim(Comment.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(5) = "Comments = ''"
        End If
        If Trim(Owner.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(6) = "Owner" & " = " & "'" & Replace(Trim(Owner.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(6) = "Owner = ''"
        End If
        If Trim(Manager.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(7) = "Manager" & " = " & "'" & Replace(Trim(Manager.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(7) = "Manager = ''"
        End If
        If Trim(Committee.Text).Length <> 0 Then
            NotNullProjectFields(8) = "SteeringCommittee" & " = " & "'" & Replace(Trim(Committee.Text), "'", "''") & "'"
        Else
            ' A blank committee name defaults to the project name plus a suffix, so a project
            ' named Alpha gets "Alpha Steering Committee". The same rule is used when the
            ' committee group is created below.
            NotNullProjectFields(8) = "SteeringCommittee = '" & Replace(Trim(Name.Text), "'", "''") & " Steering Committee'"
        End If
        If Trim(ProjectPlayer.Text).Length <> 0 Then
            NotNullProjectFields(9) = "ProjectPlayers" & " = " & "'" & Replace(Trim(ProjectPlayer.Text), "'", "''") & "'"
        Else
            ' A blank players name defaults the same way, so Alpha gets "Alpha Project Players".
            NotNullProjectFields(9) = "ProjectPlayers = '" & Replace(Trim(Name.Text), "'", "''") & " Project Players'"
        End If
        If Trim(SLA.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(10) = "SLA" & " = " & "'" & Replace(Trim(SLA.SelectedItem.Value), "'", "''") & "'"
        Else
            NotNullProjectFields(10) = "SLA = ''"
        End If
        ' The date is parsed with CDate and rebuilt as year-month-day hour:minute:second without
        ' zero padding. For example, a value on the 7th of month 3 at 9:05 AM becomes "<year>-3-7
        ' 9:5:0".
        If Trim(ProposedStart.Text).Length <> 0 And IsDate(ProposedStart.Text) Then
            Dim fixdate As String = ""
            fixdate = Year(CDate(ProposedStart.Text)) & "-" & Month(CDate(ProposedStart.Text)) & "-" & Day(CDate(ProposedStart.Text)) & " " & Hour(CDate(ProposedStart.Text)) & ":" & Minute(CDate(ProposedStart.Text)) & ":" & Second(CDate(ProposedStart.Text))
            NotNullProjectFields(11) = "ProposedStart" & " = " & "'" & Trim(fixdate) & "'"
        Else
            ' NULL is written unquoted, so a blank date clears the column instead of storing an
            ' empty string.
            NotNullProjectFields(11) = "ProposedStart = NULL"
        End If
        If Trim(ActualStart.Text).Length <> 0 And IsDate(ActualStart.Text) Then
            Dim fixdate As String = ""
            fixdate = Year(CDate(ActualStart.Text)) & "-" & Month(CDate(ActualStart.Text)) & "-" & Day(CDate(ActualStart.Text)) & " " & Hour(CDate(ActualStart.Text)) & ":" & Minute(CDate(ActualStart.Text)) & ":" & Second(CDate(ActualStart.Text))
            NotNullProjectFields(12) = "ActualStart" & " = " & "'" & Trim(fixdate) & "'"
        Else
            NotNullProjectFields(12) = "ActualStart = NULL"
        End If
        If Trim(ProposedEnd.Text).Length <> 0 And IsDate(ProposedEnd.Text) Then
            Dim fixdate As String = ""
            fixdate = Year(CDate(ProposedEnd.Text)) & "-" & Month(CDate(ProposedEnd.Text)) & "-" & Day(CDate(ProposedEnd.Text)) & " " & Hour(CDate(ProposedEnd.Text)) & ":" & Minute(CDate(ProposedEnd.Text)) & ":" & Second(CDate(ProposedEnd.Text))
            NotNullProjectFields(13) = "ProposedEnd" & " = " & "'" & Trim(fixdate) & "'"
        Else
            NotNullProjectFields(13) = "ProposedEnd = NULL"
        End If
        If Trim(ActualEnd.Text).Length <> 0 And IsDate(ActualEnd.Text) Then
            Dim fixdate As String = ""
            fixdate = Year(CDate(ActualEnd.Text)) & "-" & Month(CDate(ActualEnd.Text)) & "-" & Day(CDate(ActualEnd.Text)) & " " & Hour(CDate(ActualEnd.Text)) & ":" & Minute(CDate(ActualEnd.Text)) & ":" & Second(CDate(ActualEnd.Text))
            NotNullProjectFields(14) = "ActualEnd" & " = " & "'" & Trim(fixdate) & "'"
        Else
            NotNullProjectFields(14) = "ActualEnd = NULL"
        End If
        If Trim(Deadline.Text).Length <> 0 And IsDate(Deadline.Text) Then
            Dim fixdate As String = ""
            fixdate = Year(CDate(Deadline.Text)) & "-" & Month(CDate(Deadline.Text)) & "-" & Day(CDate(Deadline.Text)) & " " & Hour(CDate(Deadline.Text)) & ":" & Minute(CDate(Deadline.Text)) & ":" & Second(CDate(Deadline.Text))
            NotNullProjectFields(15) = "Deadline" & " = " & "'" & Trim(fixdate) & "'"
        Else
            NotNullProjectFields(15) = "Deadline = NULL"
        End If
        If Trim(AuditDate.Text).Length <> 0 And IsDate(AuditDate.Text) Then
            Dim fixdate As String = ""
            fixdate = Year(CDate(AuditDate.Text)) & "-" & Month(CDate(AuditDate.Text)) & "-" & Day(CDate(AuditDate.Text)) & " " & Hour(CDate(AuditDate.Text)) & ":" & Minute(CDate(AuditDate.Text)) & ":" & Second(CDate(AuditDate.Text))
            NotNullProjectFields(16) = "AuditDate" & " = " & "'" & Trim(fixdate) & "'"
        Else
            NotNullProjectFields(16) = "AuditDate = NULL"
        End If
        ' The location hierarchy uses the even slots 18 to 26. Each name is taken from the
        ' selected item's Text, matching how RestoreDirtyData fills these lists with names.
        If Trim(Company.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(18) = "CompanyName" & " = " & "'" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(18) = "CompanyName = ''"
        End If
        If Trim(BusinessUnit.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(20) = "BusinessUnitName" & " = " & "'" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(20) = "BusinessUnitName = ''"
        End If
        If Trim(SiteDropDown.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(22) = "SiteName" & " = " & "'" & Replace(Trim(SiteDropDown.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(22) = "SiteName = ''"
        End If
        If Trim(Organization.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(24) = "OrganizationName" & " = " & "'" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(24) = "OrganizationName = ''"
        End If
        If Trim(Department.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(26) = "DepartmentName" & " = " & "'" & Replace(Trim(Department.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(26) = "DepartmentName = ''"
        End If
        If Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(27) = "AssignedTo" & " = " & "'" & Replace(Trim(AssignedTo.SelectedItem.Value), "'", "''") & "'"
        Else
            NotNullProjectFields(27) = "AssignedTo = ''"
        End If

        ' A blank Tier1 takes the project name, both in the saved field and in the text box.
        If Trim(Tier1.Text).Length <> 0 Then
            NotNullProjectFields(28) = "Tier1" & " = " & "'" & Replace(Trim(Tier1.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(28) = "Tier1" & " = " & "'" & Replace(Trim(Name.Text), "'", "''") & "'"
            ' Tier1.Text is rewritten so that the categorization Product built below and the
            ' ProjectTier1 session value both see the defaulted name.
            Tier1.Text = Name.Text
        End If
        If Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(29) = "Tier2" & " = " & "'" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(29) = "Tier2 = ''"
        End If
        If Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(30) = "Tier3" & " = " & "'" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(30) = "Tier3 = ''"
        End If
        If Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(31) = "Tier4" & " = " & "'" & Replace(Trim(Tier4.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(31) = "Tier4 = ''"
        End If
        If Trim(ProjectType.SelectedItem.Text).Length <> 0 Then
            NotNullProjectFields(32) = "ProjectType" & " = " & "'" & Replace(Trim(ProjectType.SelectedItem.Text), "'", "''") & "'"
        Else
            NotNullProjectFields(32) = "ProjectType = ''"
        End If
        'format the current date and time for the LastModifiedDate and the CreateDate if this is a new saved project
        Dim fixdatetoday As String = ""
        ' Now is read once, so LastModifiedDate and CreateDate get exactly the same string on
        ' insert.
        Dim dtNow As Date = Date.Now
        fixdatetoday = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        fixdatetoday = Trim(fixdatetoday)

        ' A blank DBID means the project has never been saved, so this branch inserts. The other
        ' branch updates the row whose key is in DBID.
        If DBID.Text = "" Then
            ' The categorization is built from the tiers: Tier1 as Product, and Tier2 to Tier4 as
            ' Version, Platform and DB. Company is blank and EAModule is 'Project'.
            MyArray(0) = "Product" & " = " & "'" & Replace(Tier1.Text, "'", "''") & "'"
            'Make sure this Product Group combination doesn't already exist
            SQLQuery = "Product" & " = " & "'" & Replace(Tier1.Text, "'", "''") & "'"
            ' AndAlso keeps a list with no selected item from being read. In that case, and for a
            ' blank selection, the field is matched and stored as an empty string.
            If Not IsNothing(Tier2.SelectedItem) AndAlso Trim(Tier2.SelectedItem.Text) <> "" Then
                MyArray(1) = "Version" & " = " & "'" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'"
                SQLQuery = SQLQuery & " And " & "Version" & " = " & "'" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'"
            Else
                MyArray(1) = "Version = ''"
                SQLQuery = SQLQuery & " And Version" & " = " & "''"
            End If
            If Not IsNothing(Tier3.SelectedItem) AndAlso Trim(Tier3.SelectedItem.Text) <> "" Then
                MyArray(2) = "Platform" & " = " & "'" & Replace(Tier3.SelectedItem.Text, "'", "''") & "'"
                SQLQuery = SQLQuery & " And " & " Platform" & " = " & "'" & Replace(Tier3.SelectedItem.Text, "'", "''") & "'"
            Else
                MyArray(2) = "Platform = ''"
                SQLQuery = SQLQuery & " And " & " Platform = ''"
            End If
            If Not IsNothing(Tier4.SelectedItem) AndAlso Trim(Tier4.SelectedItem.Text) <> "" Then
                MyArray(3) = "DB" & " = " & "'" & Replace(Tier4.SelectedItem.Text, "'", "''") & "'"
                SQLQuery = SQLQuery & " And DB" & " = " & "'" & Replace(Tier4.SelectedItem.Text, "'", "''") & "'"
            Else
                MyArray(3) = "DB = ''"
                SQLQuery = SQLQuery & " And DB = ''"
            End If

            MyArray(4) = "Company = ''"
            SQLQuery = SQLQuery & " And Company = ''"

            MyArray(5) = "EAModule = 'Project'"

            MyBizObject = CreateObject("EasyAccess.biz")
            MyRecordset = MyBizObject.EAGet("Categorizations", "CategorizationID", SQLQuery, 1, "CategorizationID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Any returned row means this tier combination already exists. The save stops before
            ' anything is written and the user is asked for a unique categorization.
            If Not MyRecordset.EOF Then
                MyRecordset.Close()
                MyBizObject = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Project Categorization already exists. Please specify a unique Categorization for the Project in order to relate Incidents, Changes, and Task.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            Else
                MyRecordset.Close()
                MyBizObject = Nothing
                MyBizObject = CreateObject("EasyAccess.biz")
                ' The categorization key briefly goes into DBID.Text and is replaced by the
                ' project key a few lines below.
                ReturnValue = MyBizObject.EASave("Categorizations", "CategorizationID", MyArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBID.Text = ReturnValue
                ' On insert, slot 33 is LastModifiedDate and slot 34 is CreateDate. Slots 35 and
                ' 36 are filled only when the session has a non-blank login ID.
                NotNullProjectFields(33) = "LastModifiedDate" & " = " & "'" & fixdatetoday & "'"
                NotNullProjectFields(34) = "CreateDate" & " = " & "'" & fixdatetoday & "'"

                If Not Trim(Session("LoginID")).Length = 0 Then
                    NotNullProjectFields(35) = "Submitter" & " = " & "'" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                    NotNullProjectFields(36) = "LastModifiedBy" & " = " & "'" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If

                'All Mandatory fields are in place do Insert

                MyBizObject = CreateObject("EasyAccess.biz")
                ' Pkey is the key of the new Project row. It is put in DBID and in
                ' RecordLockProjectID, and the group UPDATE statements below use it in their WHERE
                ' clauses.
                Pkey = MyBizObject.EASave("Project", "ProjectID", NotNullProjectFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                DBID.Text = Pkey
                MyBizObject = Nothing
                ' Remove followed by Add replaces any earlier value under the same key.
                Session.Remove("RecordLockProjectID")
                Session.Add("RecordLockProjectID", Pkey)
                Session.Remove("ProjectTier1")
                ' Stored so that RestoreDirtyData, which reads ProjectTier1 into Tier1, shows the
                ' defaulted name.
                Session.Add("ProjectTier1", Tier1.Text)

                ' Add a Project Players Group if it doesn't exist, otherwise update to selected
                Dim NotNullProjectPlayersGroupFields(255) As Object
                ' A blank selection in the players list means no existing group was chosen, so a
                ' new group is created. Otherwise the project is linked to the chosen group.
                If Trim(ProjectPlayerList.SelectedItem.Text) = "" Then
                    If Trim(ProjectPlayer.Text) = "" Then
                        ' With no players name typed, the new group is named after the project,
                        ' matching the default stored in slot 9.
                        NotNullProjectPlayersGroupFields(0) = "GroupName" & " = " & "'" & Replace(Me.Name.Text, "'", "''") & " Project Players'"
                    Else
                        NotNullProjectPlayersGroupFields(0) = "GroupName" & " = " & "'" & Replace(Me.ProjectPlayer.Text, "'", "''") & "'"
                    End If
                    NotNullProjectPlayersGroupFields(1) = "GroupComment" & " = " & "'" & "Project Player Group for Project " & Replace(Me.Name.Text, "'", "''") & "'"
                    NotNullProjectPlayersGroupFields(2) = "GroupStatus" & " = " & "'" & "Active" & "'"
                    ' The new players group takes the selected Manager as both its manager and its
                    ' group lead.
                    NotNullProjectPlayersGroupFields(3) = "Manager" & " = " & "'" & Replace(Me.Manager.SelectedItem.Text, "'", "''") & "'"
                    NotNullProjectPlayersGroupFields(4) = "GroupLead" & " = " & "'" & Replace(Me.Manager.SelectedItem.Text, "'", "''") & "'"
                    MyBizObject = CreateObject("EasyAccess.biz")
                    RecordNo = MyBizObject.EASave("Groups", "GroupID", NotNullProjectPlayersGroupFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MyBizObject = Nothing
                    Session.Remove("RecordLockProjectPlayersID")
                    Session.Add("RecordLockProjectPlayersID", RecordNo)

                    'For new records update the ProjectPlayerID FK Check Integrity.  Primary Worker script does not catch it since this is an 11 mapping
                    MyBizObject = CreateObject("EasyAccess.biz")
                    ' The new group key is written onto the project row directly, using the
                    ' RecordLockProjectID set just after the insert.
                    ReturnValue = MyBizObject.EASQL("Update Project Set ProjectPlayersID = " & CType(RecordNo, String) & " Where ProjectID = " & Session("RecordLockProjectID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MyBizObject = Nothing
                Else
                    Session.Remove("RecordLockProjectPlayersID")
                    ' The chosen list item's Value is taken as the group key. CLng below raises an
                    ' error on a non-numeric value, which leads to CheckSave when tracing is off.
                    Session.Add("RecordLockProjectPlayersID", ProjectPlayerList.SelectedItem.Value)
                    'For new records update the ProjectPlayerID FK Check Integrity.  Primary Worker script does not catch it since this is an 11 mapping
                    MyBizObject = CreateObject("EasyAccess.biz")
                    ReturnValue = MyBizObject.EASQL("Update Project Set ProjectPlayersID = " & CType(CLng(ProjectPlayerList.SelectedItem.Value), String) & " Where ProjectID = " & CType(CLng(Session("RecordLockProjectID")), String), Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MyBizObject = Nothing
                End If

                ' Add a Project Steering Committee Group if it doesn't exist, otherwise update to selected
                If Trim(SteeringCommitteeList.SelectedItem.Text) = "" Then
                    ' The same field array is reused for the committee group. This is safe because
                    ' slots 0 to 4 are all overwritten again.
                    If Trim(Committee.Text) = "" Then
                        NotNullProjectPlayersGroupFields(0) = "GroupName" & " = " & "'" & Replace(Me.Name.Text, "'", "''") & " Steering Committee'"
                    Else
                        NotNullProjectPlayersGroupFields(0) = "GroupName" & " = " & "'" & Replace(Me.Committee.Text, "'", "''") & "'"
                    End If
                    NotNullProjectPlayersGroupFields(1) = "GroupComment" & " = " & "'" & "Steering Committee Group for Project " & Replace(Me.Name.Text, "'", "''") & "'"
                    NotNullProjectPlayersGroupFields(2) = "GroupStatus" & " = " & "'" & "Active" & "'"
                    ' The committee group takes the selected Owner as its manager and group lead,
                    ' where the players group used Manager.
                    NotNullProjectPlayersGroupFields(3) = "Manager" & " = " & "'" & Replace(Me.Owner.SelectedItem.Text, "'", "''") & "'"
                    NotNullProjectPlayersGroupFields(4) = "GroupLead" & " = " & "'" & Replace(Me.Owner.SelectedItem.Text, "'", "''") & "'"
                    MyBizObject = CreateObject("EasyAccess.biz")
                    RecordNo = MyBizObject.EASave("Groups", "GroupID", NotNullProjectPlayersGroupFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MyBizObject = Nothing
                    Session.Remove("RecordLockSteeringCommitteeID")
                    Session.Add("RecordLockSteeringCommitteeID", RecordNo)

                    'For new records update the SteeringCommitteeID FK Check Integrity.  Primary Worker script does not catch it since this is an 11 mapping

                    MyBizObject = CreateObject("EasyAccess.biz")
                    ReturnValue = MyBizObject.EASQL("Update Project Set SteeringCommitteeID = " & CType(RecordNo, String) & " Where ProjectID = " & Session("RecordLockProjectID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MyBizObject = Nothing
                Else
                    Session.Remove("RecordLockSteeringCommitteeID")
                    Session.Add("RecordLockSteeringCommitteeID", SteeringCommitteeList.SelectedItem.Value)
                    'For new records update the SteeringCommitteeID FK Check Integrity.  Primary Worker script does not catch it since this is an 11 mapping
                    MyBizObject = CreateObject("EasyAccess.biz")
                    ReturnValue = MyBizObject.EASQL("Update Project Set SteeringCommitteeID = " & CType(CLng(SteeringCommitteeList.SelectedItem.Value), String) & " Where ProjectID = " & CType(CLng(Session("RecordLockProjectID")), String), Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MyBizObject = Nothing
                End If
                ' Once inserted, the button caption switches to the localized Modify text.
                Save.Text = Application.Item(Session("Language") & " Modify")
            End If
        Else
            ' On update, slot 34 holds LastModifiedBy, while the insert path uses that slot for
            ' CreateDate. CreateDate and Submitter are therefore never rewritten here.
            NotNullProjectFields(33) = "LastModifiedDate" & " = " & "'" & fixdatetoday & "'"
            If Not Trim(Session("LoginID")).Length = 0 Then
                NotNullProjectFields(34) = "LastModifiedBy" & " = " & "'" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            ' CLng raises an error on a non-numeric DBID before any update is sent.
            WhereClause = "ProjectID" & " = " & CType(CLng(DBID.Text), String)
            ModifiedBy = Replace(Session("LoginID"), "'", "''")
            ProjectID = DBID.Text

            MyBizObject = CreateObject("EasyAccess.biz")
            ' All assignments, including the group names in slots 8 and 9, are written in one
            ' update before any group relinking below.
            SelectList = MyBizObject.EAUpdate(ProjectID, "Project", WhereClause, ModifiedBy, NotNullProjectFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            MyBizObject = Nothing

            ' See If Update is to a New Project Player Group or a Modify
            If Not IsNothing(ProjectPlayerList.SelectedItem) Then
                If Trim(ProjectPlayerList.SelectedItem.Text) <> "" Then
                    ' The relink runs only when the chosen group differs from the one recorded in
                    ' the session. Both the key and the ProjectPlayers text are then set to the
                    ' chosen group, overriding the slot 9 text just saved.
                    If Session("RecordLockProjectPlayersID") <> ProjectPlayerList.SelectedItem.Value Then
                        Session.Remove("RecordLockProjectPlayersID")
                        Session.Add("RecordLockProjectPlayersID", ProjectPlayerList.SelectedItem.Value)

                        'Primary Worker script does not catch it since this is an 11 mapping, update ProjectPlayer Name on the Project Table at this Time
                        MyBizObject = CreateObject("EasyAccess.biz")
                        ReturnValue = MyBizObject.EASQL("Update Project Set ProjectPlayersID = " & CType(CLng(ProjectPlayerList.SelectedItem.Value), String) & ", ProjectPlayers = '" & Replace(ProjectPlayerList.SelectedItem.Text, "'", "''") & "' Where ProjectID = " & CType(CLng(Session("RecordLockProjectID")), String), Session("LoginType"), Session("LoginID"), Session.SessionID)
                        MyBizObject = Nothing
                    End If
                End If
            End If

            ' See If Update is to a New Steering Committee Group or a Modify
            If Not IsNothing(SteeringCommitteeList.SelectedItem) Then
                If Trim(SteeringCommitteeList.SelectedItem.Text) <> "" Then
                    ' The same comparison is made for the committee. A blank selection keeps the
                    ' existing link and leaves the session value untouched.
                    If Session("RecordLockSteeringCommitteeID") <> SteeringCommitteeList.SelectedItem.Value Then
                        Session.Remove("RecordLockSteeringCommitteeID")
                        Session.Add("RecordLockSteeringCommitteeID", SteeringCommitteeList.SelectedItem.Value)

                        'Primary Worker script does not catch it since this is an 11 mapping, update SteeringCommittee Name on the Project Table at this Time
                        MyBizObject = CreateObject("EasyAccess.biz")
                        ReturnValue = MyBizObject.EASQL("Update Project Set SteeringCommitteeID = " & CType(CLng(SteeringCommitteeList.SelectedItem.Value), String) & ", SteeringCommittee = '" & Replace(SteeringCommitteeList.SelectedItem.Text, "'", "''") & "' Where ProjectID = " & CType(CLng(Session("RecordLockProjectID")), String), Session("LoginType"), Session("LoginID"), Session.SessionID)
                        MyBizObject = Nothing
                    End If
                End If
            End If
            'End Update
        End If

        ' Both paths reach this point with DBID holding the project key.
        ProjectID = DBID.Text
        LastModifiedBy = Replace(Session("LoginID"), "'", "''")
        MyBizObject = CreateObject("EasyAccess.biz")
        ' Runs the notification check for the saved project, with the login ID, quotes doubled, as
        ' the modifier.
        IsDeleted = MyBizObject.CheckNotificationCriteria(ProjectID, LastModifiedBy, "Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizObject = Nothing

        'Is the Project associated with a SLA?
        MyBizObject = CreateObject("EasyAccess.biz")
        ' Runs the SLA check against the saved project key.
        ReturnValue = MyBizObject.checkSLA(ProjectID, "Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizObject = Nothing

        'Stamp all of the Child Worker with the Same Last Modified On Date Time as this record

        Application.Lock()
        ' These Application values are shared by all sessions. Lock and UnLock keep another
        ' request from writing between the timestamp and the submitter session ID.
        Application.Item("ProjectDBTimestamp") = Now()
        Application.Item("ProjectSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()
        ' The header and its tooltip show the localized word Project followed by the current name.
        ProjectLabel.Text = Application.Item(Session("Language") & " Project") & " " & Name.Text
        ProjectLabel.ToolTip = Application.Item(Session("Language") & " Project") & " " & Name.Text

        'Put the ID of the current record into a session variable for possible delete, should only be done once
        Session.Remove("RecordLockProjectID")
        ' The key is stored from DBID.Text, so on both paths the session ends up holding the key
        ' as a string.
        Session.Add("RecordLockProjectID", DBID.Text)
        ' The redirect reloads the page. Its ThreadAbortException falls into CheckSave when
        ' tracing is off and is ignored there.
        Response.Redirect("Project.aspx")
' Reached only through the error handler, because the redirect above ends the normal path.
CheckSave:
        ' ThreadAbortException from either redirect is not shown to the user. For other errors,
        ' double quotes are doubled and CR and LF become spaces so the description stays a single
        ' valid VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

End Class
