' Builds the impacted-area edit page on each load: it redirects contacts, visitors who aren't
' logged in and users without incident read permission. It then fills the Status, Company,
' Business Unit, Site, Organization and Department drop-downs from the EasyAccess.biz object. When
' the session holds a record id on a first load, it reads that one ImpactedArea row into the form.
' It rebuilds the location lists as a cascade, each query narrowed by the selections above it. It
' then binds DataGrid1 to the page index stored in the session and highlights the stored row.
' Paging and highlighting state live in session keys, so they survive postbacks and visits from
' other pages.
Imports System
Imports System.Web.UI.WebControls

Partial Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The handler is installed only when the session value is the string False. With any other
        ' value, including a missing one, errors propagate normally and the cleanup at
        ' ErrorHandler is reached only on normal completion.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Both contact login types are sent to the console page before any lists are built.
        ' Response.Redirect ends the request, so nothing after it runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' Labels come from Application state keyed by language name plus a phrase, so each
        ' language needs its own entry, for example "English Impacted Area".
        ImpactedAreasLabel.Text = Application.Item(Session.Item("Language") & " Impacted Area")

        Dim strCompanySelectStatement As String

        'Direct user to login page if not logged in.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Apostrophes in the login id are doubled before the permission check, the same quoting
        ' the SQL filter strings below use.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            Response.Redirect("Contact.aspx")
        End If

        'Direct user to login page if not logged in.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If

        If Not Page.IsPostBack Then
            ' Removing the key first means a first visit with no referrer leaves no stale LastPage
            ' from an earlier page.
            Session.Remove("LastPage")
            If Not Request.UrlReferrer Is Nothing Then
                Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        Dim oRS As New ADODB.Recordset
        Dim oRS1 As New ADODB.Recordset
        Dim oRS2 As New ADODB.Recordset
        Dim intRecordCount As Integer

        ' Runs only while Status has no items, so items kept across postbacks are not added twice.
        ' The leading single-space item is the empty choice.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            ' Unlike the EAGet calls, this passes a full SQL statement, followed by the same login
            ' type, login id and session id triple that every call here sends.
            oRS = objBizObject.EASelect("Select Distinct Status FROM Status where EAModule='Impacted Area' ORDER BY Status ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
                oRS.MoveFirst()
            End If
            While Not oRS.EOF
                Status.Items.Add(oRS.Fields("Status").Value)
                oRS.MoveNext()
            End While
            oRS.Close()
            objBizObject = Nothing
        End If

        ' On a plain load Company item values are CompanyID. The record-load branch below rebuilds
        ' the list with company names as values.
        If Company.Items.Count < 1 Then
            ' The blank Company entry is added before the names, so it sits at index 0 and is
            ' selected by default.
            Company.Items.Add(New ListItem("", ""))
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            oRS = objBizObject.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
                While Not oRS.EOF
                    Company.Items.Add(New ListItem(oRS.Fields("CompanyName").Value, oRS.Fields("CompanyID").Value))
                    oRS.MoveNext()
                End While
            End If
            oRS.Close()
            objBizObject = Nothing
        End If

        If Not Page.IsPostBack Then
            'Fill BusinessUnit Dropdown list with only business units where company is null so all business units can be viewed at this level.
            BusinessUnit.Items.Clear()
            ' Item 0 is a single space with value 0. It stands for no business unit, matching the
            ' CompanyID = 0 or null filter used for the rows.
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items.Item(0).Text = " "
            BusinessUnit.Items.Item(0).Value = 0
            ' intRecordCount is the index of the item just added, so its Text and Value can be set
            ' by position. Rows with a null name are skipped without advancing it. For example,
            ' rows A (id 5), null, B (id 9) give items 0 " "/0, 1 A/5 and 2 B/9.
            intRecordCount = 0
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            oRS = objBizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
                oRS.MoveFirst()
                While Not oRS.EOF
                    If Not IsDBNull(oRS.Fields("BusinessUnitName").Value) Then
                        intRecordCount = intRecordCount + 1
                        BusinessUnit.Items.Add(oRS.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items.Item(intRecordCount).Text = oRS.Fields("BusinessUnitName").Value
                        BusinessUnit.Items.Item(intRecordCount).Value = oRS.Fields("BusinessUnitID").Value
                    End If
                    oRS.MoveNext()
                End While
            End If
            oRS.Close()
            objBizObject = Nothing
        End If
        ' Fallback so the list is never empty, for example on a postback where it came back with
        ' no items.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If Not Page.IsPostBack Then
            'Fill Site Dropdown list with only sites where company and business unit are null so all sites can be viewed at this level.
            ImpactedAreaSite.Items.Clear()
            ' Same pattern as BusinessUnit: space item at 0 with value 0, then only sites that
            ' belong to no company and no business unit.
            ImpactedAreaSite.Items.Add(" ")
            ImpactedAreaSite.Items.Item(0).Text = " "
            ImpactedAreaSite.Items.Item(0).Value = 0
            intRecordCount = 0
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            oRS = objBizObject.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
                oRS.MoveFirst()
                While Not oRS.EOF
                    If Not IsDBNull(oRS.Fields("SiteName").Value) Then
                        intRecordCount = intRecordCount + 1
                        ImpactedAreaSite.Items.Add(oRS.Fields("SiteName").Value)
                        ImpactedAreaSite.Items.Item(intRecordCount).Text = oRS.Fields("SiteName").Value
                        ImpactedAreaSite.Items.Item(intRecordCount).Value = oRS.Fields("SiteID").Value
                    End If
                    oRS.MoveNext()
                End While
            End If
            oRS.Close()
            objBizObject = Nothing
        End If
        If ImpactedAreaSite.Items.Count < 1 Then
            ImpactedAreaSite.Items.Add(New ListItem(" ", 0))
        End If

        If Not Page.IsPostBack Then
            'Fill Organization Dropdown list with only organizations where company, business unit and site are null so all sites can be viewed at this level.
            Organization.Items.Clear()
            ' Only organizations with no site, business unit or company are listed, each keyed by
            ' OrganizationID.
            Organization.Items.Add(" ")
            Organization.Items.Item(0).Text = " "
            Organization.Items.Item(0).Value = 0
            intRecordCount = 0
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            oRS = objBizObject.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
                oRS.MoveFirst()
                While Not oRS.EOF
                    If Not IsDBNull(oRS.Fields("OrganizationName").Value) Then
                        intRecordCount = intRecordCount + 1
                        Organization.Items.Add(oRS.Fields("OrganizationName").Value)
                        Organization.Items.Item(intRecordCount).Text = oRS.Fields("OrganizationName").Value
                        Organization.Items.Item(intRecordCount).Value = oRS.Fields("OrganizationID").Value
                    End If
                    oRS.MoveNext()
                End While
            End If
            oRS.Close()
            objBizObject = Nothing
        End If
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Not Page.IsPostBack Then
            'Fill Department Dropdown list with only departments where organizations are null so all departments can be viewed at this level.
            Department.Items.Clear()
            ' Only departments tied to no company, business unit, site or organization are listed.
            Department.Items.Add(" ")
            Department.Items.Item(0).Text = " "
            Department.Items.Item(0).Value = 0
            intRecordCount = 0
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            oRS = objBizObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
                oRS.MoveFirst()
                While Not oRS.EOF
                    If Not IsDBNull(oRS.Fields("DepartmentName").Value) Then
                        intRecordCount = intRecordCount + 1
                        Department.Items.Add(oRS.Fields("DepartmentName").Value)
                        Department.Items.Item(intRecordCount).Text = oRS.Fields("DepartmentName").Value
                        Department.Items.Item(intRecordCount).Value = oRS.Fields("DepartmentID").Value
                    End If
                    oRS.MoveNext()
                End While
            End If
            oRS.Close()
            objBizObject = Nothing
        End If
        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        'Translate body
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            ' Translate runs only on a first load for a non-English session. It follows the list
            ' fills, so the items it may touch already exist.
            Translate()
        End If

        If Not Page.IsPostBack Then
            ' RestoreDirtyData is called after every list is filled and before any stored record
            ' is loaded. On a first load, the record branch below then rebuilds the location
            ' lists.
            RestoreDirtyData()
        End If

        Dim intImpactedAreaID
        ' The session value decides the mode: nothing means a new entry, -1 means the licence
        ' message, and any other value is the ImpactedArea id to load.
        intImpactedAreaID = Session.Item("RecordLockProblemImpactedAreaID")

        ' For -1 the licence text is written as a client-side VBScript MsgBox into ErrorMessage.
        ' The method then returns before the record load, the grid binding and the cleanup label.
        If intImpactedAreaID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You Current Server License has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not intImpactedAreaID Is Nothing And Not Page.IsPostBack Then
            ImpactedAreasLabel.Text = Application.Item(Session.Item("Language") & " Impacted Areas")
            DeleteImpactedArea.Enabled = True
            Dim objBizObject
            objBizObject = CreateObject("EasyAccess.biz")
            ' Fetches at most one row for the id. The id is concatenated into the filter as is,
            ' with no apostrophe doubling.
            oRS = objBizObject.EAGet("ImpactedArea", "*", "ImpactedAreaID = " & intImpactedAreaID, 1, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRS.EOF Then
            If Not IsDBNull(oRS.Fields("Status").Value) Then
                ' Status items use their text as value, so the stored status string is looked up
                ' with FindByValue.
                Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(oRS.Fields("Status").Value))
            End If
            If Not IsDBNull(oRS.Fields("Description").Value) Then
                Description.Text = oRS.Fields("Description").Value
            End If
            If Not IsDBNull(oRS.Fields("CreateDate").Value) Then
                CreateDate.Text = oRS.Fields("CreateDate").Value
            End If
            If Not IsDBNull(oRS.Fields("LastModifiedBy").Value) Then
                LastModifiedBy.Text = oRS.Fields("LastModifiedBy").Value
            End If
            If Not IsDBNull(oRS.Fields("LastModifiedDate").Value) Then
                LastModifiedDate.Text = oRS.Fields("LastModifiedDate").Value
            End If
            If Not IsDBNull(oRS.Fields("Submitter").Value) Then
                Submitter.Text = oRS.Fields("Submitter").Value
            End If
            If Not IsDBNull(oRS.Fields("ImpactedAreaID").Value) Then
                DBID.Text = oRS.Fields("ImpactedAreaID").Value
            End If

            ' Company is rebuilt with names as both text and value. The stored company is added
            ' first, so it becomes the default selection, then the blank, then every company name.
            Company.Items.Clear()
            If Not IsDBNull(oRS.Fields("Company").Value) Then
                Company.Items.Add(New ListItem(oRS.Fields("Company").Value, oRS.Fields("Company").Value))
            End If
            Company.Items.Add(New ListItem("", ""))
            Dim objBizObject1
            objBizObject1 = CreateObject("EasyAccess.biz")
            oRS2 = objBizObject1.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not oRS2.EOF Then
                While Not oRS2.EOF
                    Company.Items.Add(New ListItem(oRS2.Fields("CompanyName").Value, oRS2.Fields("CompanyName").Value))
                    oRS2.MoveNext()
                End While
            End If
            oRS2.Close()
            objBizObject1 = Nothing

            BusinessUnit.Items.Clear()
            If Not IsDBNull(oRS.Fields("BusinessUnit").Value) Then
                BusinessUnit.Items.Add(New ListItem(oRS.Fields("BusinessUnit").Value, oRS.Fields("BusinessUnit").Value))
            End If
            ' The filter starts as the company's name, or as the no-company condition when the
            ' blank is selected. Each lower level then appends its own selection with And.
            If Not IsNothing(Company.SelectedItem) Then
                If Trim(Company.SelectedItem.Text) <> "" Then
                    strCompanySelectStatement = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                Else
                    strCompanySelectStatement = "(CompanyID = 0 or CompanyID Is Null) "
                End If
            End If
            Dim objBizObject2
            objBizObject2 = CreateObject("EasyAccess.biz")
            oRS2 = objBizObject2.EAGet("BusinessUnit", "BusinessUnitName", strCompanySelectStatement, 99999, "BusinessUnitName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not oRS2.EOF Then
                While Not oRS2.EOF
                    If Not IsDBNull(oRS2.Fields("BusinessUnitName").Value) Then
                        BusinessUnit.Items.Add(New ListItem(oRS2.Fields("BusinessUnitName").Value, oRS2.Fields("BusinessUnitName").Value))
                    End If
                    oRS2.MoveNext()
                End While
            End If
            oRS2.Close()
            objBizObject2 = Nothing
            ' For business unit, site, organization and department the blank goes last, so the
            ' stored value, when present, stays first and selected.
            BusinessUnit.Items.Add(New ListItem("", ""))

            ' The stored site is placed first, so it is the selected item that narrows the
            ' organizations queried next.
            ImpactedAreaSite.Items.Clear()
            If Not IsDBNull(oRS.Fields("Site").Value) Then
                ImpactedAreaSite.Items.Add(New ListItem(oRS.Fields("Site").Value, oRS.Fields("Site").Value))
            End If
            If Not IsNothing(BusinessUnit.SelectedItem) Then
                If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                    ' The filter only grows here. For company Acme and unit East the site query
                    ' filters on CompanyName = 'Acme' And BusinessUnitName = 'East'.
                    If Len(strCompanySelectStatement) = 0 Then
                        strCompanySelectStatement = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strCompanySelectStatement = strCompanySelectStatement & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If
            Dim objBizObject6
            objBizObject6 = CreateObject("EasyAccess.biz")
            oRS2 = objBizObject6.EAGet("Site", "SiteName", strCompanySelectStatement, 99999, "SiteName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not oRS2.EOF Then
                While Not oRS2.EOF
                    ' Both operands test the same SiteName field, so a row is added whenever its
                    ' SiteName is not null.
                    If Not IsDBNull(oRS2.Fields("SiteName").Value) And Not IsDBNull(oRS2.Fields("SiteName").Value) Then
                        ImpactedAreaSite.Items.Add(New ListItem(oRS2.Fields("SiteName").Value, oRS2.Fields("SiteName").Value))
                    End If
                    oRS2.MoveNext()
                End While
            End If
            oRS2.Close()
            objBizObject6 = Nothing
            ImpactedAreaSite.Items.Add(New ListItem("", ""))

            Organization.Items.Clear()
            If Not IsDBNull(oRS.Fields("Organization").Value) Then
                Organization.Items.Add(New ListItem(oRS.Fields("Organization").Value, oRS.Fields("Organization").Value))
            End If
            ' The organization query and its trailing blank run only when the site list has a
            ' selected item. The department query below has the same guard on Organization.
            If Not IsNothing(ImpactedAreaSite.SelectedItem) Then
                If Trim(ImpactedAreaSite.SelectedItem.Text) <> "" Then
                    If Len(strCompanySelectStatement) = 0 Then
                        strCompanySelectStatement = " SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strCompanySelectStatement = strCompanySelectStatement & " And SiteName = '" & Replace(ImpactedAreaSite.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                Dim objBizObject7
                objBizObject7 = CreateObject("EasyAccess.biz")
                oRS2 = objBizObject7.EAGet("Organization", "OrganizationName", strCompanySelectStatement, 99999, "OrganizationName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not oRS2.EOF Then
                    While Not oRS2.EOF
                        If Not IsDBNull(oRS2.Fields("OrganizationName").Value) Then
                            Organization.Items.Add(New ListItem(oRS2.Fields("OrganizationName").Value, oRS2.Fields("OrganizationName").Value))
                        End If
                        oRS2.MoveNext()
                    End While
                End If
                oRS2.Close()
                objBizObject7 = Nothing
                Organization.Items.Add(New ListItem("", ""))
            End If
            Department.Items.Clear()
            If Not IsDBNull(oRS.Fields("Department").Value) Then
                Department.Items.Add(New ListItem(oRS.Fields("Department").Value, oRS.Fields("Department").Value))
            End If
            If Not IsNothing(Organization.SelectedItem) Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    ' At this depth the department filter can name company, business unit, site
                    ' and organization together, for example CompanyName = 'Acme' And
                    ' BusinessUnitName = 'East' And SiteName = 'HQ' And OrganizationName = 'Ops'.
                    If Len(strCompanySelectStatement) = 0 Then
                        strCompanySelectStatement = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        strCompanySelectStatement = strCompanySelectStatement & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                Dim objBizObject8
                objBizObject8 = CreateObject("EasyAccess.biz")
                oRS2 = objBizObject8.EAGet("Department", "DepartmentName", strCompanySelectStatement, 99999, "DepartmentName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not oRS2.EOF Then
                    While Not oRS2.EOF
                        If Not IsDBNull(oRS2.Fields("DepartmentName").Value) Then
                            Department.Items.Add(New ListItem(oRS2.Fields("DepartmentName").Value, oRS2.Fields("DepartmentName").Value))
                        End If
                        oRS2.MoveNext()
                    End While
                End If
                oRS2.Close()
                objBizObject8 = Nothing
                Department.Items.Add(New ListItem("", ""))
            End If
            End If
            ' Closes the record set opened for the single row, whether or not a row was found.
            oRS.Close()
            objBizObject = Nothing

            ' Switches the save button caption to the localized Modify text because an existing
            ' record is being edited.
            SaveImpactedArea.Text = Application.Item(Session.Item("Language") & " Modify")
        End If

        SetLoginView()

        ' The flag is checked after any stored record has been loaded, so ClearFields blanks those
        ' values. Setting it back to False stops the clear from repeating on later loads.
        If Session("StartNewImpactedArea") = "True" Then
            ClearDirtyData()
            ClearFields()
            Session.Remove("StartNewImpactedArea")
            Session.Add("StartNewImpactedArea", "False")
        End If

        'Bind the datagrid to the dataview
        If Not IsNothing(Session.Item("ProblemImpactedAreaPageIndex")) Then
            ' The stored page index is set before BindData, so the grid binds that page instead of
            ' the first one.
            DataGrid1.CurrentPageIndex = Session.Item("ProblemImpactedAreaPageIndex")
        End If
        BindData()

        If Not IsNothing(Session.Item("HighlightedProblemImpactedArea")) Then
            ' The highlight is applied after binding because SelectedItem exists only once the
            ' grid has rows. An index past the rows leaves SelectedItem as Nothing, so no colours
            ' are set.
            DataGrid1.SelectedIndex = Session.Item("HighlightedProblemImpactedArea")
            If Not IsNothing(DataGrid1.SelectedItem) Then
                DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
                DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            End If
        End If

' Normal completion also falls through to this label, which closes any open record set and exits.
ErrorHandler:
        ' Checks the open-state bit before closing because ADO raises an error when Close is
        ' called on a record set that is already closed. The same check serves both normal
        ' completion and the error path.
        If Not oRS Is Nothing AndAlso (oRS.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
            oRS.Close()
        End If
        Exit Sub
    End Sub

End Class
