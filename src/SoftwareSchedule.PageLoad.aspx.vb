' Builds the software schedule form on each request. Contact logins and expired sessions are sent
' to other pages, and the session's locale and language are applied. The status, type, class,
' frequency, product tier, company, location and assignee lists are then filled from recordsets
' returned by a late-bound COM business object, each with a blank first choice. On a first request
' with a schedule ID in Session("RecordLockScheduleID"), that row is read into the fields, and the
' tier and location lists are rebuilt as cascades in which each level is queried from the text
' selected one level up. It ends by binding DataGrid1 using search criteria and a page index kept
' in session, and by highlighting a saved row.
Imports System.Web.UI.WebControls

Partial Public Class SoftwareSchedule
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs on first loads and on postbacks. Steps guarded by IsPostBack or by an empty-list test
    ''' do their work once per visit, and the rest repeat on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Tracing") = "False" Then
            ' Errors are trapped only when Session("Tracing") is exactly "False". Then any runtime
            ' error jumps to UhOh at the end, which shows the error text and skips every
            ' later step. With any other value, errors are raised normally.
            On Error GoTo UhOh
        End If
        ' Contact logins go to the page named in Session("ConsolePage"). Response.Redirect ends
        ' the request, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Cleared on each request so a message from an earlier postback does not stay on screen.
        ' Later steps may set it again.
        ErrorMessage.Text = ""
        ' A stored LCID of zero is skipped. Any other value becomes the session's locale from here
        ' on, which affects how the dates and numbers written into text boxes below are formatted.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If

        ' A missing LoggedIn key means no login is active in this session, so the login page is
        ' told that the session timed out.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' The referring URL is saved only on a first request that comes from some other page.
        ' Postbacks and reloads of this page therefore keep the page the user originally came
        ' from.
        If Not Page.IsPostBack AndAlso Not IsNothing(Request.UrlReferrer) AndAlso InStr(Request.UrlReferrer.ToString, "SoftwareSchedule.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If
        If Not Page.IsPostBack Then LoadToolTips()

        ' Translation runs once per visit, on the first request, and only when the session
        ' language is not "English".
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()

        ' Holds the software ID the user has locked, or "" when there is none. It is used only in
        ' the test that decides whether RestoreDirtyData runs.
        Dim LockedID
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            LockedID = Session("RecordLockSoftwareID")
        Else
            LockedID = ""
        End If
        If Not IsNothing(Session("CurrentSoftware")) Then
            ' Label text is looked up in the Application table under a key made of the language, a
            ' space and a phrase. With Language "English" and CurrentSoftware "ABC", the key is
            ' "English Schedule for Software", and the label shows that text followed by " ABC".
            SoftwareScheduleLabel.Text = Application.Item(Session("Language") & " Schedule for Software") & " " & Session("CurrentSoftware")
        Else
            SoftwareScheduleLabel.Text = Application.Item(Session("Language") & " Software Schedules")
        End If
        ' rsCustom is reused for every lookup below and closed after each one. rsCategorizations
        ' serves only the tier cascade in the record-loading block.
        Dim rsCustom As New ADODB.Recordset
        Dim rsCategorizations As New ADODB.Recordset
        Dim eaObj As Object
        Dim eaCategoryObj As Object

        ' Each lookup list is filled only while it has no items, so a list that still holds its
        ' items on a postback is neither queried again nor duplicated. The " " item added first
        ' gives a blank choice at index 0.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            rsCustom = eaObj.getStatusList("Schedule", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The EOF test skips MoveFirst on an empty recordset, where ADO would raise an error,
            ' and leaves only the blank choice.
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    ' Each row's Status becomes both text and value, so the record loader below
                    ' can select it with FindByValue.
                    Status.Items.Add(New ListItem(rsCustom.Fields("Status").Value, rsCustom.Fields("Status").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            ' The recordset is closed and the COM object released after each list, so neither is
            ' held across the other lookups.
            rsCustom.Close()
            eaObj = Nothing
        End If
        If ScheduleType.Items.Count < 1 Then
            ScheduleType.Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            ' EAGet is called with a table name, a column list, a filter, a number, a sort column
            ' and the caller's login type, login ID and session ID. Here it returns the
            ' ScheduleType values whose EAModule is 'Schedule'.
            rsCustom = eaObj.EAGet("ScheduleType", "ScheduleType", "EAModule='Schedule'", 9999, "ScheduleType", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    ScheduleType.Items.Add(New ListItem(rsCustom.Fields("ScheduleType").Value, rsCustom.Fields("ScheduleType").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If
        If ScheduleClass.Items.Count < 1 Then
            ScheduleClass.Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            rsCustom = eaObj.EAGet("Class", "Class", "EAModule='Schedule'", 9999, "Class", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    ScheduleClass.Items.Add(New ListItem(rsCustom.Fields("Class").Value, rsCustom.Fields("Class").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If
        ' Type is bracketed because it is a Visual Basic keyword. The list is filled from the Type
        ' column the same way as the lists above.
        If [Type].Items.Count < 1 Then
            [Type].Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            rsCustom = eaObj.EAGet("Type", "Type", "EAModule='Schedule'", 9999, "Type", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    [Type].Items.Add(New ListItem(rsCustom.Fields("Type").Value, rsCustom.Fields("Type").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If
        If Frequency.Items.Count < 1 Then
            Frequency.Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            rsCustom = eaObj.EAGet("Frequency", "Frequency", "EAModule='Schedule'", 9999, "Frequency", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    Frequency.Items.Add(New ListItem(rsCustom.Fields("Frequency").Value, rsCustom.Fields("Frequency").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If
        If Tier1.Items.Count < 1 Then
            Tier1.Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            ' Products come from Asset categorizations whose Company is blank or null, or is a
            ' group the login belongs to through GroupMembers. "Group by Product" reduces repeats
            ' to one row per product. Quotes in LoginID are doubled so the ID stays inside its SQL
            ' literal: O'Neil becomes O''Neil.
            rsCustom = eaObj.EAGet("Categorizations", "Product", "(EAModule = 'Asset') and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    Tier1.Items.Add(New ListItem(rsCustom.Fields("Product").Value, rsCustom.Fields("Product").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If

        ' Tiers 2 to 4 start with only the blank choice. Their entries depend on the tier above
        ' them and are loaded only when a record is opened below.
        If Tier2.Items.Count < 1 Then Tier2.Items.Add(" ")
        If Tier3.Items.Count < 1 Then Tier3.Items.Add(" ")
        If Tier4.Items.Count < 1 Then Tier4.Items.Add(" ")

        If Company.Items.Count < 1 Then
            ' Here each item's value is CompanyID and its text is CompanyName. The record path
            ' below rebuilds this list with the name as both text and value.
            Company.Items.Add(New ListItem("", ""))

            eaObj = CreateObject("BeldaLia.biz")

            rsCustom = eaObj.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsCustom.EOF Then
                Do While Not rsCustom.EOF()
                    Company.Items.Add(New ListItem(rsCustom.Fields("CompanyName").Value, rsCustom.Fields("CompanyID").Value))
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If
        ' Unlike the lists above, each of the four location lists is cleared and reloaded on every
        ' first request. Each lists only entries tied to no higher level: the filter requires each
        ' higher-level ID to be 0 or null.
        If Not Page.IsPostBack Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            ' The blank item's value is 0, the same ID that the filters treat as unassigned.
            BusinessUnit.Items(0).Value = 0

            ' Tracks the index of the item just added. The blank item sits at index 0, so the
            ' first named row lands at 1. Rows with a null name are skipped without counting. For
            ' example, rows "North", null and "South" put North at 1 and South at 2, and Items(2)
            ' then takes South's ID.
            Dim BusinessUnitNumberItems As Integer
            BusinessUnitNumberItems = 0

            eaObj = CreateObject("BeldaLia.biz")

            rsCustom = eaObj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    If Not IsDBNull(rsCustom.Fields("BusinessUnitName").Value) Then
                        BusinessUnitNumberItems = BusinessUnitNumberItems + 1
                        ' Adding a plain string sets both text and value to the name. The next two
                        ' lines replace the value with the numeric ID.
                        BusinessUnit.Items.Add(rsCustom.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(BusinessUnitNumberItems).Text = rsCustom.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(BusinessUnitNumberItems).Value = rsCustom.Fields("BusinessUnitID").Value
                    End If
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If

        ' Ensures the list has at least one item on a postback that returns it empty. The same
        ' guard follows each location list.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If Not Page.IsPostBack Then
            ScheduleSite.Items.Clear()
            ScheduleSite.Items.Add(" ")
            ScheduleSite.Items(0).Text = " "
            ScheduleSite.Items(0).Value = 0

            Dim ScheduleSiteNumberItems As Integer
            ScheduleSiteNumberItems = 0

            eaObj = CreateObject("BeldaLia.biz")

            ' Sites tied to neither a business unit nor a company.
            rsCustom = eaObj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    If Not IsDBNull(rsCustom.Fields("SiteName").Value) Then
                        ScheduleSiteNumberItems = ScheduleSiteNumberItems + 1
                        ScheduleSite.Items.Add(rsCustom.Fields("SiteName").Value)
                        ScheduleSite.Items(ScheduleSiteNumberItems).Text = rsCustom.Fields("SiteName").Value
                        ScheduleSite.Items(ScheduleSiteNumberItems).Value = rsCustom.Fields("SiteID").Value
                    End If
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If

        If ScheduleSite.Items.Count < 1 Then
            ScheduleSite.Items.Add(New ListItem(" ", 0))
        End If

        If Not Page.IsPostBack Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            Dim OrganizationNumberItems As Integer
            OrganizationNumberItems = 0

            eaObj = CreateObject("BeldaLia.biz")

            ' Organizations tied to no site, business unit or company.
            rsCustom = eaObj.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    If Not IsDBNull(rsCustom.Fields("OrganizationName").Value) Then
                        OrganizationNumberItems = OrganizationNumberItems + 1
                        Organization.Items.Add(rsCustom.Fields("OrganizationName").Value)
                        Organization.Items(OrganizationNumberItems).Text = rsCustom.Fields("OrganizationName").Value
                        Organization.Items(OrganizationNumberItems).Value = rsCustom.Fields("OrganizationID").Value
                    End If
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Not Page.IsPostBack Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0

            Dim DepartmentNumberItems As Integer
            DepartmentNumberItems = 0

            eaObj = CreateObject("BeldaLia.biz")

            ' Departments tied to no company, business unit, site or organization.
            rsCustom = eaObj.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
                Do While Not rsCustom.EOF()
                    If Not IsDBNull(rsCustom.Fields("DepartmentName").Value) Then
                        DepartmentNumberItems = DepartmentNumberItems + 1
                        Department.Items.Add(rsCustom.Fields("DepartmentName").Value)
                        Department.Items(DepartmentNumberItems).Text = rsCustom.Fields("DepartmentName").Value
                        Department.Items(DepartmentNumberItems).Value = rsCustom.Fields("DepartmentID").Value
                    End If
                    rsCustom.MoveNext()
                Loop
            End If
            rsCustom.Close()
            eaObj = Nothing
        End If

        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add(" ")

            eaObj = CreateObject("BeldaLia.biz")
            ' A Contact login would see only its own ContactID. Other logins get every contact,
            ' because "1=1" matches all rows.
            If Session("LoginType") = "Contact" Then
                rsCustom = eaObj.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rsCustom = eaObj.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' Sorting the recordset puts the entries in ascending ContactID order, whatever order
            ' the query returned them in.
            rsCustom.Sort = "ContactID Asc"
            If Not rsCustom.EOF Then
                rsCustom.MoveFirst()
            End If
            ' The loop tests EOF itself, so an empty result leaves only the blank choice. A
            ' ListItem built from text alone uses the ContactID as its value too.
            Do While Not rsCustom.EOF()
                AssignedTo.Items.Add(New ListItem(rsCustom.Fields("ContactID").Value))
                rsCustom.MoveNext()
            Loop
            rsCustom.Close()
            eaObj = Nothing
        End If
        ' One-shot flag. It is removed as soon as it is seen, so only this request clears the
        ' form. StartNewSoftware is also set to "False", and Clear_Info empties the fields before
        ' any record load below.
        If Session("StartNewSchedule") = "True" Then
            Session.Remove("StartNewSchedule")
            Session.Add("StartNewSoftware", "False")
            Clear_Info()
        End If
        ' Restores unsaved edits only on a first request, and only when the software in
        ' Session("SoftwareID") is the one held in LockedID.
        If Not Page.IsPostBack AndAlso (Not IsNothing(Session("SoftwareID")) And Session("SoftwareID") = LockedID) Then
            RestoreDirtyData()
        End If
        SetLoginView()
        ' Nothing means no schedule is open, so Remove is disabled. The value -1 makes the page
        ' write a VBScript MsgBox with the translated expired-licence text and the session's
        ' MsgBoxTitle into ErrorMessage. The sub then returns before the record load, the search
        ' criteria and the grid binding.
        Dim LockedScheduleID = Session("RecordLockScheduleID")
        If LockedScheduleID Is Nothing Then RemoveSchedule.Enabled = False
        If LockedScheduleID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current license has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """</" & "script>"
            Exit Sub
        End If

        ' When a schedule is open, the save button reads "Modify" in the session's language.
        If Not IsNothing(Session("RecordLockScheduleID")) Then
            SaveSchedule.Text = Application.Item(Session("Language") & " Modify")
        End If
        ' The record is read only on a first request. Postbacks therefore do not overwrite the
        ' user's edits with stored values.
        If Not LockedScheduleID Is Nothing And Not Page.IsPostBack Then
            eaObj = CreateObject("BeldaLia.biz")
            ' Quotes in the schedule ID are doubled for the SQL literal. "*" returns every column,
            ' and the fields below are read by name.
            rsCustom = eaObj.EAGet("Schedule", "*", "ScheduleID = '" & Replace(LockedScheduleID, "'", "''") & "'", 9999, "ScheduleID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rsCustom.EOF Then
                If Not IsDBNull(rsCustom.Fields("ScheduleID").Value) Then
                    DBID.Text = rsCustom.Fields("ScheduleID").Value
                    Session.Remove("CurrentSoftware")
                    ' CurrentSoftware becomes the record's EAModuleID. The title label was already
                    ' set above, so the new name appears from the next request on.
                    Session.Add("CurrentSoftware", rsCustom.Fields("EAModuleID").Value)
                End If
                If Not IsDBNull(rsCustom.Fields("CreateDate").Value) Then SubmitDate.Text = rsCustom.Fields("CreateDate").Value
                If Not IsDBNull(rsCustom.Fields("Submitter").Value) Then Submitter.Text = rsCustom.Fields("Submitter").Value
                If Not IsDBNull(rsCustom.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = rsCustom.Fields("LastModifiedDate").Value
                If Not IsDBNull(rsCustom.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = rsCustom.Fields("LastModifiedBy").Value
                If Not IsDBNull(rsCustom.Fields("ScheduleType").Value) Then
                    ' If the stored value is not in the list, FindByValue returns Nothing and
                    ' IndexOf returns -1, so the list is left with no selection. The other list
                    ' fields below follow the same rule.
                    ScheduleType.SelectedIndex = ScheduleType.Items.IndexOf(ScheduleType.Items.FindByValue(rsCustom.Fields("ScheduleType").Value))
                End If
                If Not IsDBNull(rsCustom.Fields("Name").Value) Then Name.Text = rsCustom.Fields("Name").Value
                If Not IsDBNull(rsCustom.Fields("Description").Value) Then Description.Text = rsCustom.Fields("Description").Value
                If Not IsDBNull(rsCustom.Fields("Status").Value) Then
                    Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(rsCustom.Fields("Status").Value))
                End If
                If Not IsDBNull(rsCustom.Fields("Class").Value) Then
                    ScheduleClass.SelectedIndex = ScheduleClass.Items.IndexOf(ScheduleClass.Items.FindByValue(rsCustom.Fields("Class").Value))
                End If
                If Not IsDBNull(rsCustom.Fields("Type").Value) Then
                    [Type].SelectedIndex = [Type].Items.IndexOf([Type].Items.FindByValue(rsCustom.Fields("Type").Value))
                End If
                If Not IsDBNull(rsCustom.Fields("Frequency").Value) Then
                    Frequency.SelectedIndex = Frequency.Items.IndexOf(Frequency.Items.FindByValue(rsCustom.Fields("Frequency").Value))
                End If
                If Not IsDBNull(rsCustom.Fields("Period").Value) Then Period.Text = rsCustom.Fields("Period").Value
                ' Tier1 must be selected before the next query, because that query reads
                ' Tier1.SelectedItem.Text.
                If Not IsDBNull(rsCustom.Fields("Tier1").Value) Then
                    Tier1.SelectedIndex = Tier1.Items.IndexOf(Tier1.Items.FindByValue(rsCustom.Fields("Tier1").Value))
                End If
                eaCategoryObj = CreateObject("BeldaLia.biz")
                ' The versions for the selected product, taken from Asset categorizations, are
                ' added to Tier2 after its blank item.
                rsCategorizations = eaObj.EASelect("Select Distinct Version FROM Categorizations WHERE EAModule = 'Asset' AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rsCategorizations.EOF Then
                    Do While Not rsCategorizations.EOF()
                        Tier2.Items.Add(New ListItem(rsCategorizations.Fields("Version").Value, rsCategorizations.Fields("Version").Value))
                        rsCategorizations.MoveNext()
                    Loop
                End If
                rsCategorizations.Close()
                eaCategoryObj = Nothing
                If Not IsDBNull(rsCustom.Fields("Tier2").Value) Then
                    ' The stored Tier2 value replaces the text of whichever Tier2 item is
                    ' currently selected; no entry is searched for. The Tier3 query reads that
                    ' text, so this step must come before it.
                    Tier2.SelectedItem.Text = rsCustom.Fields("Tier2").Value
                End If
                eaCategoryObj = CreateObject("BeldaLia.biz")
                ' The platforms found in Software categorizations for the chosen version are added
                ' to Tier3.
                rsCategorizations = eaCategoryObj.EASelect("Select DISTINCT Platform FROM Categorizations WHERE EAModule = 'Software' AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rsCategorizations.EOF Then
                    Do While Not rsCategorizations.EOF()
                        Tier3.Items.Add(New ListItem(rsCategorizations.Fields("Platform").Value, rsCategorizations.Fields("Platform").Value))
                        rsCategorizations.MoveNext()
                    Loop
                End If
                rsCategorizations.Close()
                eaCategoryObj = Nothing
                If Not IsDBNull(rsCustom.Fields("Tier3").Value) Then
                    ' Written before the Tier4 query, which reads Tier3.SelectedItem.Text.
                    Tier3.SelectedItem.Text = rsCustom.Fields("Tier3").Value
                End If
                eaCategoryObj = CreateObject("BeldaLia.biz")
                ' The DB values for the chosen platform are added to Tier4.
                rsCategorizations = eaCategoryObj.EASelect("Select DISTINCT DB FROM Categorizations WHERE EAModule = 'Software' AND Platform = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rsCategorizations.EOF Then
                    Do While Not rsCategorizations.EOF()
                        Tier4.Items.Add(New ListItem(rsCategorizations.Fields("DB").Value, rsCategorizations.Fields("DB").Value))
                        rsCategorizations.MoveNext()
                    Loop
                End If
                rsCategorizations.Close()
                eaCategoryObj = Nothing
                If Not IsDBNull(rsCustom.Fields("Tier4").Value) Then
                    Tier4.SelectedItem.Text = rsCustom.Fields("Tier4").Value
                End If
                If Not IsDBNull(rsCustom.Fields("ScheduledStartDate").Value) Then ScheduledStartDate.Text = rsCustom.Fields("ScheduledStartDate").Value
                If Not IsDBNull(rsCustom.Fields("ScheduledEndDate").Value) Then ScheduledEndDate.Text = rsCustom.Fields("ScheduledEndDate").Value
                If Not IsDBNull(rsCustom.Fields("ScheduledDuration").Value) Then ScheduledDuration.Text = rsCustom.Fields("ScheduledDuration").Value
                If Not IsDBNull(rsCustom.Fields("ActualStartDate").Value) Then ActualStartDate.Text = rsCustom.Fields("ActualStartDate").Value
                If Not IsDBNull(rsCustom.Fields("ActualEndDate").Value) Then ActualEndDate.Text = rsCustom.Fields("ActualEndDate").Value
                If Not IsDBNull(rsCustom.Fields("ActualDuration").Value) Then ActualDuration.Text = rsCustom.Fields("ActualDuration").Value
                If Not IsDBNull(rsCustom.Fields("CreateDate").Value) Then SubmitDate.Text = rsCustom.Fields("CreateDate").Value
                If Not IsDBNull(rsCustom.Fields("Submitter").Value) Then Submitter.Text = rsCustom.Fields("Submitter").Value
                If Not IsDBNull(rsCustom.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = rsCustom.Fields("LastModifiedBy").Value
                If Not IsDBNull(rsCustom.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = rsCustom.Fields("LastModifiedDate").Value
                ' A record was found, so the Remove button is shown and enabled.
                RemoveSchedule.Visible = True
                RemoveSchedule.Enabled = True


                ' Despite its name, this recordset serves every company and location lookup below.
                Dim rsBusinessUnit As New ADODB.Recordset

                ' The list is rebuilt with the stored company first, then a blank, then every
                ' company name used as both text and value. The cascade below reads
                ' Company.SelectedItem.Text to decide which business units to list.
                Company.Items.Clear()
                If Not IsDBNull(rsCustom.Fields("Company").Value) Then
                    Company.Items.Add(New ListItem(rsCustom.Fields("Company").Value, rsCustom.Fields("Company").Value))
                End If
                Company.Items.Add(New ListItem("", ""))

                eaObj = CreateObject("BeldaLia.biz")

                rsBusinessUnit = eaObj.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not rsBusinessUnit.EOF Then
                    Do While Not rsBusinessUnit.EOF()
                        Company.Items.Add(New ListItem(rsBusinessUnit.Fields("CompanyName").Value, rsBusinessUnit.Fields("CompanyName").Value))
                        rsBusinessUnit.MoveNext()
                    Loop
                End If
                rsBusinessUnit.Close()
                eaObj = Nothing

                ' Business units are rebuilt the same way: the stored value, then a blank, then
                ' either the selected company's units or, when the company text is blank, the
                ' units with no company.
                BusinessUnit.Items.Clear()

                If Not IsDBNull(rsCustom.Fields("BusinessUnit").Value) Then
                    BusinessUnit.Items.Add(New ListItem(rsCustom.Fields("BusinessUnit").Value, rsCustom.Fields("BusinessUnit").Value))
                End If

                BusinessUnit.Items.Add(New ListItem("", ""))

                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        eaObj = CreateObject("BeldaLia.biz")
                        rsBusinessUnit = eaObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rsBusinessUnit.EOF Then
                            Do While Not rsBusinessUnit.EOF()
                                If Not IsDBNull(rsBusinessUnit.Fields("BusinessUnitName").Value) Then
                                    BusinessUnit.Items.Add(New ListItem(rsBusinessUnit.Fields("BusinessUnitName").Value, rsBusinessUnit.Fields("BusinessUnitName").Value))
                                End If
                                rsBusinessUnit.MoveNext()
                            Loop
                        End If
                        rsBusinessUnit.Close()
                        eaObj = Nothing
                    End If
                End If

                ' Exactly one of this block and the one above runs, chosen by whether the trimmed
                ' company text is empty. A company text of "  " trims to "", so the units with no
                ' company are loaded.
                If Trim(Company.SelectedItem.Text) = "" Then
                    eaObj = CreateObject("BeldaLia.biz")
                    rsBusinessUnit = eaObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rsBusinessUnit.EOF Then
                        Do While Not rsBusinessUnit.EOF()
                            If Not IsDBNull(rsBusinessUnit.Fields("BusinessUnitName").Value) Then
                                BusinessUnit.Items.Add(New ListItem(rsBusinessUnit.Fields("BusinessUnitName").Value, rsBusinessUnit.Fields("BusinessUnitName").Value))
                            End If
                            rsBusinessUnit.MoveNext()
                        Loop
                    End If
                    rsBusinessUnit.Close()
                    eaObj = Nothing
                End If

                ' Sites start with the stored site and a blank. Then come the selected business
                ' unit's sites and the sites tied directly to the selected company with no
                ' business unit. With both a company and a unit chosen, the list holds the results
                ' of both queries.
                ScheduleSite.Items.Clear()

                If Not IsDBNull(rsCustom.Fields("Site").Value) Then
                    ScheduleSite.Items.Add(New ListItem(rsCustom.Fields("Site").Value, rsCustom.Fields("Site").Value))
                End If

                ScheduleSite.Items.Add(New ListItem("", ""))

                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                        eaObj = CreateObject("BeldaLia.biz")
                        rsBusinessUnit = eaObj.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rsBusinessUnit.EOF Then
                            Do While Not rsBusinessUnit.EOF()
                                If Not IsDBNull(rsBusinessUnit.Fields("SiteName").Value) And Not IsDBNull(rsBusinessUnit.Fields("SiteName").Value) Then
                                    ScheduleSite.Items.Add(New ListItem(rsBusinessUnit.Fields("SiteName").Value, rsBusinessUnit.Fields("SiteName").Value))
                                End If
                                rsBusinessUnit.MoveNext()
                            Loop
                        End If
                        rsBusinessUnit.Close()
                        eaObj = Nothing
                    End If
                End If

                If Not IsNothing(Company.SelectedItem) Then
                    If Trim(Company.SelectedItem.Text) <> "" Then
                        eaObj = CreateObject("BeldaLia.biz")
                        rsBusinessUnit = eaObj.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rsBusinessUnit.EOF Then
                            Do While Not rsBusinessUnit.EOF()
                                If Not IsDBNull(rsBusinessUnit.Fields("SiteName").Value) Then
                                    ScheduleSite.Items.Add(New ListItem(rsBusinessUnit.Fields("SiteName").Value, rsBusinessUnit.Fields("SiteName").Value))
                                End If
                                rsBusinessUnit.MoveNext()
                            Loop
                        End If
                        rsBusinessUnit.Close()
                        eaObj = Nothing
                    End If
                End If
                ' Only when both the company and business unit texts are blank are the sites with
                ' neither loaded.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                    eaObj = CreateObject("BeldaLia.biz")
                    rsBusinessUnit = eaObj.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rsBusinessUnit.EOF Then
                        Do While Not rsBusinessUnit.EOF()
                            If Not IsDBNull(rsBusinessUnit.Fields("SiteName").Value) Then
                                ScheduleSite.Items.Add(New ListItem(rsBusinessUnit.Fields("SiteName").Value, rsBusinessUnit.Fields("SiteName").Value))
                            End If
                            rsBusinessUnit.MoveNext()
                        Loop
                    End If
                    rsBusinessUnit.Close()
                    eaObj = Nothing
                End If

                ' Organizations start with the stored value and a blank, followed by those under
                ' the selected site.
                Organization.Items.Clear()

                If Not IsDBNull(rsCustom.Fields("Organization").Value) Then
                    Organization.Items.Add(New ListItem(rsCustom.Fields("Organization").Value, rsCustom.Fields("Organization").Value))
                End If

                Organization.Items.Add(New ListItem("", ""))

                If Not IsNothing(ScheduleSite.SelectedItem) Then
                    If Trim(ScheduleSite.SelectedItem.Text) <> "" Then
                        eaObj = CreateObject("BeldaLia.biz")
                        rsBusinessUnit = eaObj.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(ScheduleSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rsBusinessUnit.EOF Then
                            Do While Not rsBusinessUnit.EOF()
                                If Not IsDBNull(rsBusinessUnit.Fields("OrganizationName").Value) Then
                                    Organization.Items.Add(New ListItem(rsBusinessUnit.Fields("OrganizationName").Value, rsBusinessUnit.Fields("OrganizationName").Value))
                                End If
                                rsBusinessUnit.MoveNext()
                            Loop
                        End If
                        rsBusinessUnit.Close()
                        eaObj = Nothing
                    End If
                End If

                ' Organizations tied to nothing are added only when the company, business unit and
                ' site texts are all blank.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ScheduleSite.SelectedItem.Text) = "" Then
                    eaObj = CreateObject("BeldaLia.biz")
                    rsBusinessUnit = eaObj.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rsBusinessUnit.EOF Then
                        Do While Not rsBusinessUnit.EOF()
                            If Not IsDBNull(rsBusinessUnit.Fields("OrganizationName").Value) Then
                                Organization.Items.Add(New ListItem(rsBusinessUnit.Fields("OrganizationName").Value, rsBusinessUnit.Fields("OrganizationName").Value))
                            End If
                            rsBusinessUnit.MoveNext()
                        Loop
                    End If
                    rsBusinessUnit.Close()
                    eaObj = Nothing
                End If

                ' Departments start with the stored value and a blank, followed by those under the
                ' selected organization. All four higher texts must be blank before the unassigned
                ' departments are added.
                Department.Items.Clear()

                If Not IsDBNull(rsCustom.Fields("Department").Value) Then
                    Department.Items.Add(New ListItem(rsCustom.Fields("Department").Value, rsCustom.Fields("Department").Value))
                End If

                Department.Items.Add(New ListItem("", ""))

                If Not IsNothing(Organization.SelectedItem) Then
                    If Trim(Organization.SelectedItem.Text) <> "" Then
                        eaObj = CreateObject("BeldaLia.biz")
                        rsBusinessUnit = eaObj.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not rsBusinessUnit.EOF Then
                            Do While Not rsBusinessUnit.EOF()
                                If Not IsDBNull(rsBusinessUnit.Fields("DepartmentName").Value) Then
                                    Department.Items.Add(New ListItem(rsBusinessUnit.Fields("DepartmentName").Value, rsBusinessUnit.Fields("DepartmentName").Value))
                                End If
                                rsBusinessUnit.MoveNext()
                            Loop
                        End If
                        rsBusinessUnit.Close()
                        eaObj = Nothing
                    End If
                End If

                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ScheduleSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    eaObj = CreateObject("BeldaLia.biz")
                    rsBusinessUnit = eaObj.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not rsBusinessUnit.EOF Then
                        Do While Not rsBusinessUnit.EOF()
                            If Not IsDBNull(rsBusinessUnit.Fields("DepartmentName").Value) Then
                                Department.Items.Add(New ListItem(rsBusinessUnit.Fields("DepartmentName").Value, rsBusinessUnit.Fields("DepartmentName").Value))
                            End If
                            rsBusinessUnit.MoveNext()
                        Loop
                    End If
                    rsBusinessUnit.Close()
                    eaObj = Nothing
                End If
            End If
            ' The record's recordset is closed whether or not a row was found.
            rsCustom.Close()
            eaObj = Nothing
        End If
        ' Stored only when absent, so criteria already in the session are kept. With
        ' RecordLockSoftwareID 42, the criteria become "EAModuleID = 42 and EAModule =
        ' 'Software'".
        If IsNothing(Session("SoftwareScheduleSearchCriteria")) Then Session.Add("SoftwareScheduleSearchCriteria", "EAModuleID = " & Session("RecordLockSoftwareID") & " and EAModule = 'Software'")
        ' The page index is restored before BindData so that the binding shows that page.
        If Not IsNothing(Session("SoftwareSchedulePageIndex")) Then DataGrid1.CurrentPageIndex = Session("SoftwareSchedulePageIndex")
        BindData()
        ' Highlighting comes after BindData because SelectedItem refers to a bound row. The stored
        ' value is used as a row index on the current page.
        If Not IsNothing(Session("HighlightedSoftwareScheduleID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedSoftwareScheduleID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
Exit Sub
' Errors trapped at the top land here. The error text is shown and the sub ends, and any lists, record
' fields or grid not yet filled stay as they were.
UhOh:
        ' Response.Redirect ends a request by raising ThreadAbortException, which On Error would
        ' also route here, so that case is not shown as an error. Other error text is HTML-encoded
        ' so it displays as plain text.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = Server.HtmlEncode(Err.Description)
    End Sub

End Class
