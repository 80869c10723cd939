' Prepares the page for editing one impacted area of a change on every request. It turns away
' contact logins, expired sessions and users without read permission on changes, then fills the
' status, company and organization-hierarchy dropdowns. On first load, when
' Session("RecordLockChangeImpactedAreaID") holds a record ID, it reads that impacted area and
' rebuilds the company, business unit, site, organization and department lists as a cascade, each
' list filtered by the selections above it, before copying the stored fields into the form. It
' then restores grid paging and highlighting and binds the grid. Last, for the change in
' Session("RecordLockChangeID"), it counts related rows of several kinds to label the navigation
' buttons. All state between pages travels in Session keys, and Session("Tracing") decides whether
' errors are shown in a message box or raised.
Imports ADODB

Partial Class ChangeImpactedAreas
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on first load and on every postback alike; the list fills guarded by IsPostBack or by
    ''' an empty-list test rely on view state to keep their items on later postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here

        'below prevents user from setting to false, while allowing resetting to false even if an error occurs in any page.  False speeds page load when set to false.
        Dim strWhere As String
        ' When Session("Tracing") is "False", any runtime error jumps to LineLocal at the end of
        ' this handler, which shows the error in a message box; the steps after the failing one are
        ' skipped. With any other value, errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo LineLocal 'Used for tracing
        ' Contact logins, plain or LDAP, are sent to their console page before any other check;
        ' Response.Redirect ends the request, so none of the code below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Cleared on each request because a label keeps its text in view state, so a message
        ' script written on an earlier request would otherwise be rendered again.
        ErrorMessage.Text = ""

        ' The caption comes from the Application translation table, keyed by the session language
        ' followed by an English phrase; for language "English" the key is "English Impacted Areas
        ' for Change", and the change ID is appended. The edit branch below replaces this caption
        ' when a specific impacted area is loaded.
        ImpactedAreasLabel.Text = Application(Session("Language") & " Impacted Areas for Change") & " " & Session("RecordLockChangeID")

        ' A missing LoggedIn flag means the session has expired or never started, so the login
        ' page is told it is a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The login ID has its single quotes doubled before it is used for the Read check on the
        ' Change module; users who fail that check go back to their console page.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") = False Then Response.Redirect(Session("ConsolePage"))

        ' This check runs after the session and permission tests, and a failure sends the user to
        ' the login page without the timeout flag.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        If Page.IsPostBack = False Then
            ' LastPage is removed first so that a referrer from an earlier visit cannot carry
            ' over.
            Session.Remove("LastPage")
            ' This stores the referrer on first load. With none, UrlReferrer is Nothing and
            ' LastPage is left unset.
            If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        If Page.IsPostBack = False Then
            ' Tooltips are applied only on first load, because web controls carry their ToolTip in
            ' view state on later postbacks.
            LoadToolTips()
        End If


        ' Translation runs only for sessions whose language is not English, and only on first
        ' load.
        If Session("Language") <> "English" And Page.IsPostBack = False Then Translate()

        Dim rs As New Recordset
        Dim rs2 As New Recordset
        Dim rs3 As New Recordset

        ' The status list is filled only while it is empty, so it is built once and then kept by
        ' view state. The leading " " item gives a blank choice at index 0.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")

            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            ' EASelect takes a complete SQL statement, while the EAGet calls below pass table,
            ' columns, where clause, row count and sort order as separate arguments. Here it
            ' returns the distinct statuses of the 'Impacted Area' module in ascending order.
            rs = bizObject.EASelect("Select Distinct Status FROM Status where EAModule='Impacted Area' ORDER BY Status ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is guarded by EOF because an empty recordset has no first record to move
            ' to.
            If rs.EOF = False Then rs.MoveFirst()
            While rs.EOF = False
                Status.Items.Add(rs("Status").Value)
                rs.MoveNext()
            End While
            rs.Close()
            bizObject = Nothing
        End If

        ' In this first fill, the company list has a blank item with value "" and then each
        ' company with its name as text and its CompanyID as value. The edit branch below replaces
        ' these with items whose value is the name.
        If Me.Company.Items.Count < 1 Then
            Me.Company.Items.Add(New ListItem("", ""))
            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            ' The where clause "1=1" matches every row, so all companies are fetched, ordered by
            ' name.
            rs = bizObject.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                While rs.EOF = False
                    Me.Company.Items.Add(New ListItem(rs("CompanyName").Value, rs("CompanyID").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        Dim intCounter As Integer

        If Page.IsPostBack = False Then
            ' On first load the list is rebuilt from scratch. Index 0 is a blank entry with value
            ' 0, followed only by business units that belong to no company (CompanyID 0 or null).
            Me.BusinessUnit.Items.Clear()
            Me.BusinessUnit.Items.Add(" ")
            Me.BusinessUnit.Items(0).Text = " "
            Me.BusinessUnit.Items(0).Value = 0

            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            intCounter = 0
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            rs = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While rs.EOF = False
                    ' intCounter tracks the index of the item just added, so Text and Value are
                    ' set on that item; rows with a null name are skipped without advancing it.
                    ' For example, names "A", null, "B" give items 0 " ", 1 "A", 2 "B".
                    If IsDBNull(rs("BusinessUnitName").Value) = False Then
                        intCounter = intCounter + 1
                        Me.BusinessUnit.Items.Add(rs("BusinessUnitName").Value)
                        Me.BusinessUnit.Items(intCounter).Text = rs("BusinessUnitName").Value
                        Me.BusinessUnit.Items(intCounter).Value = rs("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        ' If the list arrives empty on a postback, a blank item with value 0 is added so that the
        ' list is never empty.
        If Me.BusinessUnit.Items.Count < 1 Then Me.BusinessUnit.Items.Add(New ListItem(" ", 0))


        If Page.IsPostBack = False Then
            ImpactedAreaSite.Items.Clear()
            ImpactedAreaSite.Items.Add(" ")
            ImpactedAreaSite.Items(0).Text = " "
            ImpactedAreaSite.Items(0).Value = 0

            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            intCounter = 0
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            ' Sites are limited to those tied to neither a business unit nor a company, using the
            ' same index-tracking fill as the business units.
            rs = bizObject.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While rs.EOF = False
                    If IsDBNull(rs("SiteName").Value) = False Then
                        intCounter = intCounter + 1
                        ImpactedAreaSite.Items.Add(rs("SiteName").Value)
                        ImpactedAreaSite.Items(intCounter).Text = rs("SiteName").Value
                        ImpactedAreaSite.Items(intCounter).Value = rs("SiteID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        If ImpactedAreaSite.Items.Count < 1 Then ImpactedAreaSite.Items.Add(New ListItem(" ", 0))

        If Page.IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            intCounter = 0
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            ' Organizations must also have no site, so only those unassigned at the site, business
            ' unit and company levels are listed.
            rs = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While rs.EOF = False
                    If IsDBNull(rs("OrganizationName").Value) = False Then
                        intCounter = intCounter + 1
                        Organization.Items.Add(rs("OrganizationName").Value)
                        Organization.Items(intCounter).Text = rs("OrganizationName").Value
                        Organization.Items(intCounter).Value = rs("OrganizationID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        If Organization.Items.Count < 1 Then Organization.Items.Add(New ListItem(" ", 0))

        If Page.IsPostBack = False Then
            Me.Department.Items.Clear()
            Me.Department.Items.Add(" ")
            Me.Department.Items(0).Text = " "
            Me.Department.Items(0).Value = 0

            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            intCounter = 0
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            ' Departments must be unassigned at all four levels above them: company, business
            ' unit, site and organization.
            rs = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While rs.EOF = False
                    If IsDBNull(rs("DepartmentName").Value) = False Then
                        intCounter = intCounter + 1
                        Me.Department.Items.Add(rs("DepartmentName").Value)
                        Me.Department.Items(intCounter).Text = rs("DepartmentName").Value
                        Me.Department.Items(intCounter).Value = rs("DepartmentID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            bizObject = Nothing
        End If

        If Me.Department.Items.Count < 1 Then Me.Department.Items.Add(New ListItem(" ", 0))

        'Check that the record is not locked
        Dim RecordLockeChangeImpactedAreaID = Session("RecordLockChangeImpactedAreaID")
        ' A record ID of -1 makes the handler write a client-side VBScript message box with the
        ' license-expiry text into ErrorMessage and return at once. On that request the grid is
        ' not bound and the count labels are not set.
        If RecordLockeChangeImpactedAreaID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Your current server license has expired. Please contact our sales at 555-0100 or 555-0199 or visit our web site at http://www.vendor.example .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The form switches to edit mode only on first load with a record ID present, and the
        ' caption then shows both the impacted area ID and the change ID.
        If Not RecordLockeChangeImpactedAreaID Is Nothing And Page.IsPostBack = False Then
            ImpactedAreasLabel.Text = Application(Session("Language") & " Impacted Area") & " " & RecordLockeChangeImpactedAreaID & " " & Application(Session("Language") & " for Change") & " " & Session("RecordLockChangeID")
            DeleteImpactedArea.Enabled = True
            '************************************************************************************************
            'SQL statement built from Generator values.
            '************************************************************************************************
            Dim bizObject As Object = CreateObject("BeldaLia.biz")
            ' One row is requested for the ID, and its fields are read directly from the current
            ' record, so this branch expects the ID to match an existing row.
            rs = bizObject.EAGet("ImpactedArea", "*", "ImpactedAreaID = " & RecordLockeChangeImpactedAreaID, 1, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Me.Company.Items.Clear()
            ' The stored company name is added first, so the dropdown, which has no explicit
            ' selection, reports it as the selected item. A blank entry and every company name
            ' follow. Here the name serves as both text and value, unlike the ID values of the
            ' first fill.
            If IsDBNull(rs("Company").Value) = False Then Me.Company.Items.Add(New ListItem(rs("Company").Value, rs("Company").Value))
            Me.Company.Items.Add(New ListItem("", ""))
            Dim bizObject2 As Object = CreateObject("BeldaLia.biz")
            rs2 = bizObject2.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs2.EOF = False Then
                While rs2.EOF = False
                    Me.Company.Items.Add(New ListItem(rs2("CompanyName").Value, rs2("CompanyName").Value))
                    rs2.MoveNext()
                End While
            End If
            rs2.Close()
            bizObject2 = Nothing

            Me.BusinessUnit.Items.Clear()
            ' The stored business unit goes first so that it becomes the selected item. If it is
            ' null, the first queried business unit takes that place and drives the site filter
            ' below.
            If IsDBNull(rs("BusinessUnit").Value) = False Then Me.BusinessUnit.Items.Add(New ListItem(rs("BusinessUnit").Value, rs("BusinessUnit").Value))
            If IsNothing(Me.Company.SelectedItem) = False Then
                ' A stored company filters business units by its name, with quotes doubled for the
                ' SQL literal: company X'Y gives CompanyName = 'X''Y'. A blank first item means
                ' the record has no company, so only business units without a company are listed.
                If Trim(Me.Company.SelectedItem.Text) <> "" Then strWhere = "CompanyName = '" & Replace(Me.Company.SelectedItem.Text, "'", "''") & "'" Else strWhere = "(CompanyID = 0 or CompanyID Is Null) "
            End If

            bizObject2 = CreateObject("BeldaLia.biz")
            rs2 = bizObject2.EAGet("BusinessUnit", "BusinessUnitName", strWhere, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs2.EOF = False Then
                While rs2.EOF = False
                    If IsDBNull(rs2("BusinessUnitName").Value) = False Then Me.BusinessUnit.Items.Add(New ListItem(rs2("BusinessUnitName").Value, rs2("BusinessUnitName").Value))
                    rs2.MoveNext()
                End While
            End If
            rs2.Close()
            bizObject2 = Nothing
            ' Here the blank entry goes after the queried names, whereas in the company list it
            ' came before them.
            Me.BusinessUnit.Items.Add(New ListItem("", ""))

            ImpactedAreaSite.Items.Clear()
            If IsDBNull(rs("Site").Value) = False Then ImpactedAreaSite.Items.Add(New ListItem(rs("Site").Value, rs("Site").Value))
            If IsNothing(Me.BusinessUnit.SelectedItem) = False Then
                If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" Then
                    ' strWhere accumulates down the hierarchy. Each level appends "And <level>Name
                    ' = '...'" to the filter built from the levels above, so the site query is
                    ' narrowed by company and business unit together, for example "CompanyName =
                    ' 'C' And BusinessUnitName = 'B'". A blank business unit leaves the filter
                    ' unchanged.
                    If Len(strWhere) = 0 Then strWhere = " BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'" Else strWhere = strWhere & " And BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            bizObject2 = CreateObject("BeldaLia.biz")
            rs2 = bizObject2.EAGet("Site", "SiteName", strWhere, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs2.EOF = False Then
                While rs2.EOF = False
                    ' Sites that match the combined filter are added by name, null names are
                    ' skipped, and a blank entry is appended afterwards.
                    If IsDBNull(rs2("SiteName").Value) = False And IsDBNull(rs2("SiteName").Value) = False Then ImpactedAreaSite.Items.Add(New ListItem(rs2("SiteName").Value, rs2("SiteName").Value))
                    rs2.MoveNext()
                End While
            End If
            rs2.Close()
            bizObject2 = Nothing
            ImpactedAreaSite.Items.Add(New ListItem("", ""))

            Organization.Items.Clear()
            If IsDBNull(rs("Organization").Value) = False Then Organization.Items.Add(New ListItem(rs("Organization").Value, rs("Organization").Value))
            ' Unlike the lists above, the organization query and its trailing blank entry run only
            ' when the site list has a selected item; otherwise the list keeps just the stored
            ' organization, if any.
            If IsNothing(ImpactedAreaSite.SelectedItem) = False Then
                If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                    If Len(strWhere) = 0 Then strWhere = " SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'" Else strWhere = strWhere & " And SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                End If
                bizObject2 = CreateObject("BeldaLia.biz")
                rs2 = bizObject2.EAGet("Organization", "OrganizationName", strWhere, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs2.EOF = False Then
                    While rs2.EOF = False
                        If IsDBNull(rs2("OrganizationName").Value) = False Then Organization.Items.Add(New ListItem(rs2("OrganizationName").Value, rs2("OrganizationName").Value))
                        rs2.MoveNext()
                    End While
                End If
                rs2.Close()
                bizObject2 = Nothing

                Organization.Items.Add(New ListItem("", ""))
            End If

            Me.Department.Items.Clear()
            If IsDBNull(rs("Department").Value) = False Then Me.Department.Items.Add(New ListItem(rs("Department").Value, rs("Department").Value))
            ' The department list follows the same pattern, and its filter can now carry up to
            ' four conditions: company, business unit, site and organization.
            If IsNothing(Organization.SelectedItem) = False Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(strWhere) = 0 Then strWhere = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'" Else strWhere = strWhere & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If

                bizObject2 = CreateObject("BeldaLia.biz")
                rs2 = bizObject2.EAGet("Department", "DepartmentName", strWhere, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs2.EOF = False Then
                    While rs2.EOF = False
                        If IsDBNull(rs2("DepartmentName").Value) = False Then Me.Department.Items.Add(New ListItem(rs2("DepartmentName").Value, rs2("DepartmentName").Value))
                        rs2.MoveNext()
                    End While
                End If
                rs2.Close()
                bizObject2 = Nothing
                Me.Department.Items.Add(New ListItem("", ""))
            End If

            ' Status is matched by value. When the stored status is not in the list, FindByValue
            ' returns Nothing, IndexOf gives -1, and setting that index clears the selection.
            If IsDBNull(rs("Status").Value) = False Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(rs("Status").Value))

            ' Each remaining field is copied only when it is not null; otherwise the control keeps
            ' whatever text it already had.
            If IsDBNull(rs("Description").Value) = False Then Description.Text = rs("Description").Value

            If IsDBNull(rs("CreateDate").Value) = False Then CreateDate.Text = rs("CreateDate").Value

            If IsDBNull(rs("LastModifiedBy").Value) = False Then LastModifiedBy.Text = rs("LastModifiedBy").Value

            If IsDBNull(rs("LastModifiedDate").Value) = False Then LastModifiedDate.Text = rs("LastModifiedDate").Value

            If IsDBNull(rs("Submitter").Value) = False Then Submitter.Text = rs("Submitter").Value

            ' DBID receives the record's key, so the edited impacted area's ID stays on the page.
            If IsDBNull(rs("ImpactedAreaID").Value) = False Then DBID.Text = rs("ImpactedAreaID").Value
            rs.Close()
            bizObject = Nothing

            ' The save button is relabelled Modify in the session language to show that an
            ' existing record is being edited, and deletion is enabled.
            SaveImpactedArea.Text = Application(Session("Language") & " Modify")
            DeleteImpactedArea.Enabled = True

        End If

        SetLoginView()

        ' When StartNewImpactedArea is "True", both the stored dirty data and the form fields are
        ' cleared, and the flag is then reset to "False" so the clearing happens only once.
        ' Because this runs before RestoreDirtyData, nothing is restored from the earlier data.
        If Session("StartNewImpactedArea") = "True" Then
            ClearDirtyData()
            ClearFields()

            Session.Remove("StartNewImpactedArea")
            Session.Add("StartNewImpactedArea", "False")
        End If

        ' On first load this runs after the record fields are filled, so any values
        ' RestoreDirtyData sets take precedence over those just read from the database.
        If Page.IsPostBack = False Then RestoreDirtyData()

        If IsNothing(Session("ChangeImpactedAreasPageIndex")) = False Then
            ' The saved page index is applied before BindData, so the grid binds directly to the
            ' page that was last viewed.
            DataGrid1.CurrentPageIndex = Session("ChangeImpactedAreasPageIndex")
        End If

        BindData()

        'Adds highlighting to last browsed Change.
        If IsNothing(Session("HighlightedChangeImpactedAreasDatagridID")) = False Then
            ' Highlighting has to follow BindData, because SelectedItem refers to a row of the
            ' bound current page. The stored value is a row index on that page, not a record ID.
            DataGrid1.SelectedIndex = Session("HighlightedChangeImpactedAreasDatagridID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        Dim ds As New DataSet
        'Add records found in Work Log.  Get count to be displayed in the worklog count button.

        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        Dim bizObj As Object = CreateObject("BizClass.NET")
        ' Each block from here on counts rows related to the change in
        ' Session("RecordLockChangeID"); this call returns a DataSet rather than a Recordset. When
        ' there are rows, the button turns bold dark blue with a singular or plural label: 1 row
        ' gives "1 Worklog" and 3 rows give "3 Worklogs". With zero rows the button keeps its
        ' default text and style.
        ds = bizObj.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Drawing.Color.DarkBlue
            Worklogs.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklog")
            Else
                Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklogs")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing

        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ' Impacted areas are linked to the change through EAModule 'Change' and EAModuleID; the
        ' task, approval, finance, attachment and attribute counts below use the same pair.
        ds = bizObj.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Area")
            Else
                ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Areas")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing


        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ds = bizObj.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            TasksButton.ForeColor = Drawing.Color.DarkBlue
            TasksButton.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                TasksButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Task")
            Else
                TasksButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Tasks")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing


        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ds = bizObj.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            ApprovalsButton.ForeColor = Drawing.Color.DarkBlue
            ApprovalsButton.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                ApprovalsButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
            Else
                ApprovalsButton.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing


        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ds = bizObj.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Finances.ForeColor = Drawing.Color.DarkBlue
            Finances.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finance")
            Else
                Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finances")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing


        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ' Associations are counted in both directions: rows where the change is the source module
        ' and rows where it is the associated module.
        ds = bizObj.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Drawing.Color.DarkBlue
            Associations.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
            Else
                Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing


        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ds = bizObj.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Attachments.ForeColor = Drawing.Color.DarkBlue
            Attachments.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
            Else
                Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing

        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ' Audit rows are matched on the ID column instead of EAModuleID.
        ds = bizObj.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Me.Audit.ForeColor = Drawing.Color.DarkBlue
            Me.Audit.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Me.Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audit")
            Else
                Me.Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audits")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing


        '************************************************************************************************
        'SQL statement built from Generator values.
        '************************************************************************************************
        bizObj = CreateObject("BizClass.NET")
        ds = bizObj.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Attributes.ForeColor = Drawing.Color.DarkBlue
            Attributes.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                ' Attribute rows are labelled as request fields rather than attributes.
                Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Field")
            Else
                Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Fields")
            End If
        End If
        ds.Dispose()
        bizObj = Nothing
' This is the target of the tracing error handler; reaching it by error leaves all later updates
' undone and shows the error (a redirect's thread abort is no error to show).
LineLocal:
        ' When the handler finishes normally and falls through to this label, Err.Number is 0 and
        ' nothing is shown.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

End Class
