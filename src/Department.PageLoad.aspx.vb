' Handles every load of the department page: it guards access, fills the lookup drop-downs, and on
' the first request for a locked department copies that record into the form. Users are redirected
' if they log in as contacts, if the session has no login, or if they lack read permission on
' Contact. Every lookup and record read goes through the late-bound EasyAccess.biz COM object,
' passing login type, login ID and session ID, and returns an ADODB recordset that is walked row
' by row. The Company, BusinessUnit, Site and Organization lists cascade, so each is rebuilt from
' the value left selected in the list before it. Session keys carry state between requests:
' RecordLockDepartmentID picks the record, DepartmentDatagridType picks the journal, attribute or
' attachment panel, and DepartmentPageIndex and HighlightedDepartmentDatagridID restore the grid's
' page and selected row around BindData.
Imports System.Configuration.ConfigurationManager
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Drawing
Partial Public Class Department
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Errors jump to ErrorHandler only when the Tracing session value is exactly "False". That
        ' label just ends the Sub, so a failure leaves the page partly filled. With any other
        ' value, or no value, the error propagates.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Contact-type logins, plain or LDAP, never use this page and are sent to the page stored
        ' in ConsolePage. Response.Redirect ends the response, so the rest of this handler runs
        ' only for the other login types.
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        End If
        ErrorMessage.Text = ""
        ' The culture ID is applied only when one is stored and it is non-zero. Because the date
        ' fields further down are turned into text implicitly, this LCID decides how they are
        ' formatted.
        If Not IsNothing(Session.Item("LCID")) Then
            If Session.Item("LCID") <> 0 Then
                Session.LCID = CInt(Session.Item("LCID"))
            End If
        End If
        ' A missing LoggedIn value means no one is logged in on this session, so the login page is
        ' told the session timed out.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Single quotes in the login ID are doubled, the usual escape for a SQL string literal,
        ' before the permission check. A user without Read rights on Contact is sent to
        ' Asset.aspx.
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Contact") Then
            Response.Redirect("Asset.aspx")
        End If
        ' On a first request only, the referring URL is saved as LastPage. InStr returns 0 when
        ' the text is absent, so "< 1" means the referrer is not Company.aspx. Arriving from
        ' Company.aspx keeps the LastPage that was saved earlier.
        If Not Page.IsPostBack AndAlso Not Request.UrlReferrer Is Nothing AndAlso InStr(Request.UrlReferrer.ToString(), "Company.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If
        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        ' Translation runs only on the first request and only for a session language other than
        ' English.
        If Session.Item("Language") <> "English" And Not Page.IsPostBack Then Translate()

        Dim DepartmentRS As New ADODB.Recordset
        Dim CompanyRS As New ADODB.Recordset
        ' These are untyped late-bound locals. iCounter holds the index of the item last added to
        ' a list, so that item's Text and Value can be set by position.
        Dim iCounter, DepartmentID, objBiz, objBiz2, CompanyID
        iCounter = 0

        ' Each lookup list is queried only while it is empty. A list that already has items, for
        ' example items kept across a postback, is not fetched again. The blank item added first
        ' sits at index 0, and the record-loading block later overwrites it with the stored value.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            ' A new COM instance is created for each lookup and released by setting the variable
            ' to Nothing after the recordset is closed.
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.getStates(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    ' A ListItem built from text alone has a Value equal to its Text, so the
                    ' chosen state name is also the posted value.
                    State.Items.Add(New ListItem(DepartmentRS.Fields("State").Value))
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' Company statuses are added as plain strings, so each item's Value follows its Text.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.getCompanyStatusList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    Status.Items.Add(DepartmentRS.Fields("CompanyStatus").Value)
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' Service-level names are requested with "Department" as the first argument. The same
        ' blank-first, fill-once pattern applies.
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.getSLAShortList("Department", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    SLA.Items.Add(DepartmentRS.Fields("SLAName").Value)
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' Company categories use the same pattern. A stored category later replaces only the Text
        ' of item 0.
        If Category.Items.Count < 1 Then
            Category.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.getCompanyCategoryList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    Category.Items.Add(DepartmentRS.Fields("CompanyCategory").Value)
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' Connectivity options use the same pattern. A stored value later replaces both Text and
        ' Value of item 0 and selects it.
        If Connectivity.Items.Count < 1 Then
            Connectivity.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.getConnectivityList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    Connectivity.Items.Add(DepartmentRS.Fields("Connectivity").Value)
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' This initial company list gives the blank entry the value 0, which the cascade checks
        ' below treat as "no company". The filter "1=1" matches every row, and the rows are
        ' ordered by CompanyName.
        If CompanyDropDown.Items.Count < 1 Then
            CompanyDropDown.Items.Add(New ListItem("", 0))
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                Do While Not DepartmentRS.EOF
                    CompanyDropDown.Items.Add(New ListItem(DepartmentRS.Fields("CompanyName").Value, DepartmentRS.Fields("CompanyID").Value))
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' On a first request, business units attached to no company (CompanyID 0 or NULL) are
        ' listed. Rows with a NULL name are skipped without moving iCounter. For example, rows
        ' A(5), NULL(6), B(7) give " "/0, A/5, B/7 at indexes 0, 1, 2.
        If Not Page.IsPostBack Then
            BusinessUnitDropDown.Items.Clear()
            BusinessUnitDropDown.Items.Add(" ")
            BusinessUnitDropDown.Items(0).Text = " "
            BusinessUnitDropDown.Items(0).Value = 0
            iCounter = 0

            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    If Not IsDBNull(DepartmentRS.Fields("BusinessUnitName").Value) Then
                        iCounter = iCounter + 1
                        BusinessUnitDropDown.Items.Add(DepartmentRS.Fields("BusinessUnitName").Value)
                        BusinessUnitDropDown.Items(iCounter).Text = DepartmentRS.Fields("BusinessUnitName").Value
                        BusinessUnitDropDown.Items(iCounter).Value = DepartmentRS.Fields("BusinessUnitID").Value
                    End If
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' If the list arrives empty on a postback, a blank item with value 0 is added so the list
        ' always has an item to select.
        If BusinessUnitDropDown.Items.Count < 1 Then
            BusinessUnitDropDown.Items.Add(New ListItem(" ", 0))
        End If

        ' On a first request, sites tied to neither a business unit nor a company are listed,
        ' starting from a blank item with value 0.
        If Not Page.IsPostBack Then
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            iCounter = 0

            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    If Not IsDBNull(DepartmentRS.Fields("SiteName").Value) Then
                        iCounter = iCounter + 1
                        SiteDropDown.Items.Add(DepartmentRS.Fields("SiteName").Value)
                        SiteDropDown.Items(iCounter).Text = DepartmentRS.Fields("SiteName").Value
                        SiteDropDown.Items(iCounter).Value = DepartmentRS.Fields("SiteID").Value
                    End If
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New ListItem(" ", 0))
        End If

        ' On a first request, organizations tied to no site, business unit or company are listed.
        ' The same skip-NULL and iCounter indexing applies as for business units.
        If Not Page.IsPostBack Then
            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(" ")
            OrganizationDropDown.Items(0).Text = " "
            OrganizationDropDown.Items(0).Value = 0
            iCounter = 0

            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    If Not IsDBNull(DepartmentRS.Fields("OrganizationName").Value) Then
                        iCounter = iCounter + 1
                        OrganizationDropDown.Items.Add(DepartmentRS.Fields("OrganizationName").Value)
                        OrganizationDropDown.Items(iCounter).Text = DepartmentRS.Fields("OrganizationName").Value
                        OrganizationDropDown.Items(iCounter).Value = DepartmentRS.Fields("OrganizationID").Value
                    End If
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        If OrganizationDropDown.Items.Count < 1 Then
            OrganizationDropDown.Items.Add(New ListItem(" ", 0))
        End If

        ' Contacts are only loaded for an existing department, so a new record gets a single blank
        ' contact with value 0.
        If ContactDropDown.Items.Count < 1 Then
            ContactDropDown.Items.Add(New ListItem(" ", 0))
        End If

        ' A first request with no locked department is a new record. The journal controls stay
        ' visible while the attribute and attachment editors are hidden and their switch buttons
        ' disabled.
        If Not Page.IsPostBack And IsNothing(Session.Item("RecordLockDepartmentID")) Then
            JournalEntry.Visible = True
            SaveJournal.Visible = True
            DeleteJournalEntry.Visible = True
            DeleteJournalEntryYes.Visible = True
            DeleteJournalEntryNo.Visible = True
            JournalEntriesButton.Enabled = False
            SelectPreDefinedAttributeLabel.Visible = False
            OrLabel.Visible = False
            CreateNewAttributeLabel.Visible = False
            AttributesList.Visible = False
            ValuesList.Visible = False
            AttributeValue.Visible = False
            Attribute.Visible = False
            SaveAttribute.Visible = False
            ClearAttribute.Visible = False
            DeleteAttribute.Visible = False
            DeleteAttributeYes.Visible = False
            DeleteAttributeNo.Visible = False
            ValueLabel1.Visible = False
            ValueLabel2.Visible = False
            AttributesButton.Enabled = False
            FileInput.Visible = False
            AddAttachment.Visible = False
            DeleteAttachment.Visible = False
            DeleteYes.Visible = False
            DeleteNo.Visible = False
            ShowAttachment.Visible = False
            SaveToDisk.Visible = False
            AttachmentComments.Visible = False
            AttachmentComment.Visible = False
            Attachments.Enabled = False
        End If

        ' Predefined attribute names for the 'Contact' module fill the attribute list once.
        ' DISTINCT removes duplicates, and each name serves as both text and value.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    AttributesList.Items.Add(New ListItem(DepartmentRS.Fields("AttributeName").Value, DepartmentRS.Fields("AttributeName").Value))
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing
        End If

        ' The value list only gets a single empty item here.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        ' SetLoginView runs on every request, before any record is loaded.
        Call SetLoginView()

        ' Val turns the session value into a number for the filter. A missing value yields 0, and
        ' text such as "12abc" yields 12.
        DepartmentID = Session.Item("RecordLockDepartmentID")
        If Not DepartmentID Is Nothing And Not Page.IsPostBack Then
            objBiz = CreateObject("EasyAccess.biz")
            ' The department is read with all columns. The blocks below also use CompanyName,
            ' BusinessUnitName, SiteName and OrganizationName from this same recordset.
            DepartmentRS = objBiz.EAGet("Department", "*", "DepartmentID = " & Val(DepartmentID), 9999, "DepartmentName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            ' Every column is copied only when it is not DBNull. A NULL column therefore leaves
            ' its control blank, or leaves its placeholder item untouched.
            If Not DepartmentRS.EOF Then
                If Not IsDBNull(DepartmentRS.Fields("CompanyID").Value) Then CompanyID = DepartmentRS.Fields("CompanyID").Value
                If Not IsDBNull(DepartmentRS.Fields("DepartmentName").Value) Then
                    Name.Text = DepartmentRS.Fields("DepartmentName").Value
                    ' The heading label gets an HTML-encoded copy of the name because a Label
                    ' writes its text unencoded. The TextBox is given the raw name.
                    Label1.Text = Server.HtmlEncode(DepartmentRS.Fields("DepartmentName").Value)
                    Session.Remove("OriginalDepartmentName")
                    ' The name as loaded is kept in session, replacing any previous value, so
                    ' later requests can compare against it.
                    Session.Add("OriginalDepartmentName", DepartmentRS.Fields("DepartmentName").Value)
                End If
                If Not IsDBNull(DepartmentRS.Fields("DepartmentID").Value) Then DBID.Text = DepartmentRS.Fields("DepartmentID").Value
                If Not IsDBNull(DepartmentRS.Fields("StreetAddress").Value) Then Address.Text = DepartmentRS.Fields("StreetAddress").Value
                If Not IsDBNull(DepartmentRS.Fields("City").Value) Then City.Text = DepartmentRS.Fields("City").Value
                ' The blank placeholder at index 0 becomes the stored state and is selected. If
                ' that state is also in the list below, it appears twice. For example, a stored
                ' "Ohio" gives "Ohio" at index 0 and again in alphabetical order.
                If Not IsDBNull(DepartmentRS.Fields("StateProv").Value) Then
                    State.Items(0).Text = DepartmentRS.Fields("StateProv").Value
                    State.Items(0).Value = DepartmentRS.Fields("StateProv").Value
                    State.SelectedIndex = 0
                End If
                If Not IsDBNull(DepartmentRS.Fields("Country").Value) Then Country.Text = DepartmentRS.Fields("Country").Value
                If Not IsDBNull(DepartmentRS.Fields("PCode").Value) Then Zip.Text = DepartmentRS.Fields("PCode").Value
                If Not IsDBNull(DepartmentRS.Fields("WebSite").Value) Then Website.Text = DepartmentRS.Fields("WebSite").Value
                If Not IsDBNull(DepartmentRS.Fields("Phone").Value) Then Phone.Text = DepartmentRS.Fields("Phone").Value
                If Not IsDBNull(DepartmentRS.Fields("Fax").Value) Then Fax.Text = DepartmentRS.Fields("Fax").Value
                ' Only the Text of item 0 is replaced here. Because that item was created without
                ' a value, its Value follows the new Text, and with no other selection index 0 is
                ' the one shown.
                If Not IsDBNull(DepartmentRS.Fields("Status").Value) Then Status.Items(0).Text = DepartmentRS.Fields("Status").Value
                If Not IsDBNull(DepartmentRS.Fields("Category").Value) Then Category.Items(0).Text = DepartmentRS.Fields("Category").Value
                If Not IsDBNull(DepartmentRS.Fields("Connectivity").Value) Then
                    Connectivity.Items(0).Text = DepartmentRS.Fields("Connectivity").Value
                    Connectivity.Items(0).Value = DepartmentRS.Fields("Connectivity").Value
                    Connectivity.SelectedIndex = 0
                End If
                If Not IsDBNull(DepartmentRS.Fields("Vendor").Value) Then Vendor.Text = DepartmentRS.Fields("Vendor").Value
                If Not IsDBNull(DepartmentRS.Fields("Comments").Value) Then Comment.Text = DepartmentRS.Fields("Comments").Value
                If Not IsDBNull(DepartmentRS.Fields("SLAName").Value) Then
                    SLA.Items(0).Text = DepartmentRS.Fields("SLAName").Value
                    SLA.Items(0).Value = DepartmentRS.Fields("SLAName").Value
                    SLA.SelectedIndex = 0
                End If
                ' These date values are converted to text implicitly, using the culture set from
                ' LCID above.
                If Not IsDBNull(DepartmentRS.Fields("StartDate").Value) Then StartDate.Text = DepartmentRS.Fields("StartDate").Value
                If Not IsDBNull(DepartmentRS.Fields("EndDate").Value) Then EndDate.Text = DepartmentRS.Fields("EndDate").Value
                If Not IsDBNull(DepartmentRS.Fields("ExpiryDate").Value) Then ExpiryDate.Text = DepartmentRS.Fields("ExpiryDate").Value
                If Not IsDBNull(DepartmentRS.Fields("RenewalDate").Value) Then RenewalDate.Text = DepartmentRS.Fields("RenewalDate").Value
            End If

            ' The company list is rebuilt with the department's own company first, then the blank
            ' "no company" entry (value 0), then every company. Index 0 is what ends up selected,
            ' so it drives the cascade below. If the record has no company, the blank entry comes
            ' first instead.
            CompanyDropDown.Items.Clear()
            ' AndAlso keeps the fields from being read when the recordset is at EOF.
            If Not DepartmentRS.EOF AndAlso (Not IsDBNull(DepartmentRS.Fields("CompanyName").Value) And Not IsDBNull(DepartmentRS.Fields("CompanyID").Value)) Then CompanyDropDown.Items.Add(New ListItem(DepartmentRS.Fields("CompanyName").Value, DepartmentRS.Fields("CompanyID").Value))
            CompanyDropDown.Items.Add(New ListItem("", 0))
            objBiz2 = CreateObject("EasyAccess.biz")
            CompanyRS = objBiz2.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not CompanyRS.EOF Then
                Do While Not CompanyRS.EOF
                    CompanyDropDown.Items.Add(New ListItem(CompanyRS.Fields("CompanyName").Value, CompanyRS.Fields("CompanyID").Value))
                    CompanyRS.MoveNext()
                Loop
            End If
            CompanyRS.Close()
            objBiz2 = Nothing

            BusinessUnitDropDown.Items.Clear()
            If Not DepartmentRS.EOF AndAlso (Not IsDBNull(DepartmentRS.Fields("BusinessUnitName").Value) And Not IsDBNull(DepartmentRS.Fields("BusinessUnitID").Value)) Then
                BusinessUnitDropDown.Items.Add(New ListItem(DepartmentRS.Fields("BusinessUnitName").Value, DepartmentRS.Fields("BusinessUnitID").Value))
            End If
            BusinessUnitDropDown.Items.Add(New ListItem("", 0))
            ' Business units of the selected company follow the department's own unit and the
            ' blank entry. IsNumeric is checked before comparing with 0 so a non-numeric value is
            ' never converted. A value of 0 (no company) skips the query.
            If Not IsNothing(CompanyDropDown.SelectedItem) Then
                If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                    If CompanyDropDown.SelectedItem.Value <> 0 Then
                        objBiz2 = CreateObject("EasyAccess.biz")
                        CompanyRS = objBiz2.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), 99999, "BusinessUnitName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        If Not CompanyRS.EOF Then
                            Do While Not CompanyRS.EOF
                                If Not IsDBNull(CompanyRS.Fields("BusinessUnitName").Value) And Not IsDBNull(CompanyRS.Fields("BusinessUnitID").Value) Then BusinessUnitDropDown.Items.Add(New ListItem(CompanyRS.Fields("BusinessUnitName").Value, CompanyRS.Fields("BusinessUnitID").Value))
                                CompanyRS.MoveNext()
                            Loop
                        End If
                        CompanyRS.Close()
                        objBiz2 = Nothing
                    End If
                End If
            End If

            ' When the selected company's text is blank, unattached business units are listed
            ' instead. For example, a department with no company gets the blank entry followed by
            ' units whose CompanyID is 0 or NULL.
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                objBiz2 = CreateObject("EasyAccess.biz")
                CompanyRS = objBiz2.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not CompanyRS.EOF Then
                    Do While Not CompanyRS.EOF
                        If Not IsDBNull(CompanyRS.Fields("BusinessUnitName").Value) And Not IsDBNull(CompanyRS.Fields("BusinessUnitID").Value) Then BusinessUnitDropDown.Items.Add(New ListItem(CompanyRS.Fields("BusinessUnitName").Value, CompanyRS.Fields("BusinessUnitID").Value))
                        CompanyRS.MoveNext()
                    Loop
                End If
                CompanyRS.Close()
                objBiz2 = Nothing
            End If

            ' The site list starts with the department's own site and the blank entry. It then
            ' adds sites for the selected business unit and sites of the selected company that
            ' have no business unit. Only when both company and business unit are blank does it
            ' add fully unattached sites.
            SiteDropDown.Items.Clear()
            If Not DepartmentRS.EOF AndAlso (Not IsDBNull(DepartmentRS.Fields("SiteName").Value) And Not IsDBNull(DepartmentRS.Fields("SiteID").Value)) Then SiteDropDown.Items.Add(New ListItem(DepartmentRS.Fields("SiteName").Value, DepartmentRS.Fields("SiteID").Value))
            SiteDropDown.Items.Add(New ListItem("", 0))
            If Not IsNothing(BusinessUnitDropDown.SelectedItem) Then
                ' AndAlso makes the comparison with 0 run only for numeric values. Example:
                ' company 3 and unit 8 list sites with BusinessUnitID 8, then sites with CompanyID
                ' 3 and no unit.
                If IsNumeric(BusinessUnitDropDown.SelectedItem.Value) AndAlso BusinessUnitDropDown.SelectedItem.Value <> 0 Then
                    objBiz2 = CreateObject("EasyAccess.biz")
                    CompanyRS = objBiz2.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & Trim(BusinessUnitDropDown.SelectedItem.Value), 99999, "SiteName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                    If Not CompanyRS.EOF Then
                        Do While Not CompanyRS.EOF
                            If Not IsDBNull(CompanyRS.Fields("SiteName").Value) And Not IsDBNull(CompanyRS.Fields("SiteID").Value) Then SiteDropDown.Items.Add(New ListItem(CompanyRS.Fields("SiteName").Value, CompanyRS.Fields("SiteID").Value))
                            CompanyRS.MoveNext()
                        Loop
                    End If
                    CompanyRS.Close()
                    objBiz2 = Nothing
                End If
            End If

            If Not IsNothing(CompanyDropDown.SelectedItem) Then
                If IsNumeric(CompanyDropDown.SelectedItem.Value) AndAlso CompanyDropDown.SelectedItem.Value <> 0 Then
                    objBiz2 = CreateObject("EasyAccess.biz")
                    CompanyRS = objBiz2.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CompanyDropDown.SelectedItem.Value & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                    If Not CompanyRS.EOF Then
                        Do While Not CompanyRS.EOF
                            If Not IsDBNull(CompanyRS.Fields("SiteName").Value) And Not IsDBNull(CompanyRS.Fields("SiteID").Value) Then SiteDropDown.Items.Add(New ListItem(CompanyRS.Fields("SiteName").Value, CompanyRS.Fields("SiteID").Value))
                            CompanyRS.MoveNext()
                        Loop
                    End If
                    CompanyRS.Close()
                    objBiz2 = Nothing
                End If
            End If

            ' This branch applies only when both the company and business unit selections have
            ' blank text, which happens when the record has neither and the blank entry is first.
            If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropDown.SelectedItem.Text) = "" Then
                objBiz2 = CreateObject("EasyAccess.biz")
                CompanyRS = objBiz2.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not CompanyRS.EOF Then
                    Do While Not CompanyRS.EOF
                        If Not IsDBNull(CompanyRS.Fields("SiteName").Value) And Not IsDBNull(CompanyRS.Fields("SiteID").Value) Then SiteDropDown.Items.Add(New ListItem(CompanyRS.Fields("SiteName").Value, CompanyRS.Fields("SiteID").Value))
                        CompanyRS.MoveNext()
                    Loop
                End If
                CompanyRS.Close()
                objBiz2 = Nothing
            End If

            ' The organization list starts with the department's organization and the blank entry.
            ' It then adds organizations of the selected site, and fully unattached ones only when
            ' company, business unit and site are all blank.
            OrganizationDropDown.Items.Clear()
            If Not DepartmentRS.EOF AndAlso (Not IsDBNull(DepartmentRS.Fields("OrganizationName").Value) And Not IsDBNull(DepartmentRS.Fields("OrganizationID").Value)) Then OrganizationDropDown.Items.Add(New ListItem(DepartmentRS.Fields("OrganizationName").Value, DepartmentRS.Fields("OrganizationID").Value))
            OrganizationDropDown.Items.Add(New ListItem("", 0))
            If Not IsNothing(SiteDropDown.SelectedItem) Then
                If IsNumeric(SiteDropDown.SelectedItem.Value) AndAlso SiteDropDown.SelectedItem.Value <> 0 Then
                    objBiz2 = CreateObject("EasyAccess.biz")
                    CompanyRS = objBiz2.EAGet("Organization", "OrganizationID, OrganizationName", "SiteID = " & Trim(SiteDropDown.SelectedItem.Value), 99999, "OrganizationName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                    If Not CompanyRS.EOF Then
                        Do While Not CompanyRS.EOF
                            If Not IsDBNull(CompanyRS.Fields("OrganizationName").Value) And Not IsDBNull(CompanyRS.Fields("OrganizationID").Value) Then OrganizationDropDown.Items.Add(New ListItem(CompanyRS.Fields("OrganizationName").Value, CompanyRS.Fields("OrganizationID").Value))
                            CompanyRS.MoveNext()
                        Loop
                    End If
                    CompanyRS.Close()
                    objBiz2 = Nothing
                End If
            End If

            If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropDown.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" Then
                objBiz2 = CreateObject("EasyAccess.biz")
                CompanyRS = objBiz2.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not CompanyRS.EOF Then
                    Do While Not CompanyRS.EOF
                        If Not IsDBNull(CompanyRS.Fields("OrganizationName").Value) And Not IsDBNull(CompanyRS.Fields("OrganizationID").Value) Then OrganizationDropDown.Items.Add(New ListItem(CompanyRS.Fields("OrganizationName").Value, CompanyRS.Fields("OrganizationID").Value))
                        CompanyRS.MoveNext()
                    Loop
                End If
                CompanyRS.Close()
                objBiz2 = Nothing
            End If

            ' The department recordset is closed only here, because every cascade step above still
            ' reads its name and ID columns.
            DepartmentRS.Close()
            objBiz = Nothing

            ' Contacts in this department are listed as "First Last" with ContactID as the value,
            ' sorted by last then first name. A row missing any of the three fields is skipped.
            ' iCounter restarts at 0 because index 0 is the blank item.
            ContactDropDown.Items.Clear()
            ContactDropDown.Items.Add(" ")
            objBiz = CreateObject("EasyAccess.biz")
            DepartmentRS = objBiz.EAGet("Contact", "ContactID, FirstName, LastName", "DepartmentID = " & Val(DepartmentID), 99999, "LastName, FirstName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            iCounter = 0
            If Not DepartmentRS.EOF Then
                Do While Not DepartmentRS.EOF
                    If Not IsDBNull(DepartmentRS.Fields("FirstName").Value) And Not IsDBNull(DepartmentRS.Fields("LastName").Value) And Not IsDBNull(DepartmentRS.Fields("ContactID").Value) Then
                        iCounter = iCounter + 1
                        ContactDropDown.Items.Add(DepartmentRS.Fields("FirstName").Value & " " & DepartmentRS.Fields("LastName").Value)
                        ContactDropDown.Items(iCounter).Text = DepartmentRS.Fields("FirstName").Value & " " & DepartmentRS.Fields("LastName").Value
                        ContactDropDown.Items(iCounter).Value = DepartmentRS.Fields("ContactID").Value
                    End If
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            objBiz = Nothing

            ' The save button caption comes from an application-level string keyed by language
            ' plus " Modify", for example "English Modify".
            SaveDepartment.Text = Application.Item(Session.Item("Language") & " Modify")

            ' With a record loaded, the related-data buttons and delete are enabled.
            ShowOpenIncidents.Enabled = True
            ShowChangeRequests.Enabled = True
            ShowProjects.Enabled = True
            ShowAudit.Enabled = True
            ShowJournalEntries.Enabled = True
            ShowAssociations.Enabled = True
            ShowAttributes.Enabled = True
            ShowAssets.Enabled = True
            ShowAttachments.Enabled = True
            SaveJournal.Enabled = True
            DeleteDepartment.Enabled = True
            ' The journal editor shows for "JournalEntries" and also for any other grid type
            ' except Attributes or Attachments, such as "Clear". The button for the panel
            ' currently shown is disabled, and the others stay enabled to switch panels.
            If Session.Item("DepartmentDatagridType") = "JournalEntries" Then
                JournalEntry.Visible = True
                SaveJournal.Visible = True
                DeleteJournalEntry.Visible = True
                DeleteJournalEntryYes.Visible = True
                DeleteJournalEntryNo.Visible = True
                JournalEntriesButton.Enabled = False
                JournalEntry.Enabled = True
            ElseIf Session.Item("DepartmentDatagridType") = "Attributes" Or Session.Item("DepartmentDatagridType") = "Attachments" Then
                JournalEntry.Visible = False
                SaveJournal.Visible = False
                DeleteJournalEntry.Visible = False
                DeleteJournalEntryYes.Visible = False
                DeleteJournalEntryNo.Visible = False
                JournalEntriesButton.Enabled = True
            Else
                JournalEntry.Visible = True
                SaveJournal.Visible = True
                DeleteJournalEntry.Visible = True
                DeleteJournalEntryYes.Visible = True
                DeleteJournalEntryNo.Visible = True
                JournalEntriesButton.Enabled = False
                JournalEntry.Enabled = True
            End If
            ' The attribute editor is visible only in Attributes mode. Otherwise it is hidden and
            ' its switch button is enabled.
            If Session.Item("DepartmentDatagridType") = "Attributes" Then
                SelectPreDefinedAttributeLabel.Visible = True
                OrLabel.Visible = True
                CreateNewAttributeLabel.Visible = True
                AttributesList.Visible = True
                ValuesList.Visible = True
                AttributeValue.Visible = True
                Attribute.Visible = True
                SaveAttribute.Visible = True
                ClearAttribute.Visible = True
                DeleteAttribute.Visible = True
                DeleteAttributeYes.Visible = True
                DeleteAttributeNo.Visible = True
                ValueLabel1.Visible = True
                ValueLabel2.Visible = True
                AttributesButton.Enabled = False
            Else
                SelectPreDefinedAttributeLabel.Visible = False
                OrLabel.Visible = False
                CreateNewAttributeLabel.Visible = False
                AttributesList.Visible = False
                ValuesList.Visible = False
                AttributeValue.Visible = False
                Attribute.Visible = False
                SaveAttribute.Visible = False
                ClearAttribute.Visible = False
                DeleteAttribute.Visible = False
                DeleteAttributeYes.Visible = False
                DeleteAttributeNo.Visible = False
                ValueLabel1.Visible = False
                ValueLabel2.Visible = False
                AttributesButton.Enabled = True
            End If

            ' The attachment controls are visible only in Attachments mode. Otherwise they are
            ' hidden and the Attachments button is enabled.
            If Session.Item("DepartmentDatagridType") = "Attachments" Then
                FileInput.Visible = True
                AddAttachment.Visible = True
                DeleteAttachment.Visible = True
                DeleteYes.Visible = True
                DeleteNo.Visible = True
                ShowAttachment.Visible = True
                SaveToDisk.Visible = True
                AttachmentComments.Visible = True
                AttachmentComment.Visible = True
                Attachments.Enabled = False
            Else
                FileInput.Visible = False
                AddAttachment.Visible = False
                DeleteAttachment.Visible = False
                DeleteYes.Visible = False
                DeleteNo.Visible = False
                ShowAttachment.Visible = False
                SaveToDisk.Visible = False
                AttachmentComments.Visible = False
                AttachmentComment.Visible = False
                Attachments.Enabled = True
            End If

        End If

        ' This runs on every request. Without a locked department, all related-data and panel
        ' buttons are disabled, which overrides anything enabled above. With one, delete stays
        ' enabled.
        If IsNothing(Session.Item("RecordLockDepartmentID")) Then
            ShowOpenIncidents.Enabled = False
            ShowChangeRequests.Enabled = False
            ShowProjects.Enabled = False
            ShowAudit.Enabled = False
            ShowJournalEntries.Enabled = False
            ShowAssociations.Enabled = False
            ShowAttributes.Enabled = False
            ShowAssets.Enabled = False
            ShowAttachments.Enabled = False
            SaveJournal.Enabled = False
            JournalEntriesButton.Enabled = False
            Attachments.Enabled = False
            AttributesButton.Enabled = False
        Else
            DeleteDepartment.Enabled = True
        End If

        ' On the first visit in a session, the search criteria become "1=2", a condition no row
        ' satisfies. DepartmentInitialLoad is then stored so this happens only once; only its
        ' presence is checked, not its False value.
        If Not Page.IsPostBack And IsNothing(Session.Item("DepartmentInitialLoad")) Then
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "1=2")
            Session.Add("DepartmentInitialLoad", False)
        End If
        ' A missing grid type defaults to "Clear" so BindData and the checks below always receive
        ' a value.
        If IsNothing(Session.Item("DepartmentDatagridType")) Then
            Session.Add("DepartmentDatagridType", "Clear")
        End If
        ' The saved page index is set before BindData so the binding produces the remembered page.
        If Not IsNothing(Session.Item("DepartmentPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session.Item("DepartmentPageIndex"))
        End If
        BindData(Session.Item("DepartmentDatagridType"))
        ' Highlighting is applied after BindData because SelectedItem refers to the rows just
        ' bound. The stored number is a row index within the current page.
        If Not IsNothing(Session.Item("HighlightedDepartmentDatagridID")) Then
            DataGrid1.SelectedIndex = CInt(Session.Item("HighlightedDepartmentDatagridID"))
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If
        ' With a highlighted row, the save and add buttons are enabled, and each delete or show
        ' button is enabled only for the panel type it belongs to.
        If Not IsNothing(Session.Item("HighlightedDepartmentDatagridID")) Then
            AddAttachment.Enabled = True
            SaveAttribute.Enabled = True
            SaveJournal.Enabled = True
            If Not IsNothing(Session.Item("DepartmentDatagridType")) Then
                If Session.Item("DepartmentDatagridType") = "Attachments" Then
                    ShowAttachment.Enabled = True
                    SaveToDisk.Enabled = True
                    DeleteAttachment.Enabled = True
                Else
                    ShowAttachment.Enabled = False
                    SaveToDisk.Enabled = False
                    DeleteAttachment.Enabled = False
                End If

                If Session.Item("DepartmentDatagridType") = "Attributes" Then
                    DeleteAttribute.Enabled = True
                Else
                    DeleteAttribute.Enabled = False
                End If

                ' In journal mode, the save button is relabelled for modifying. On a first
                ' request, the text of the entry held in RecordLockDepartmentJournalEntryID is
                ' loaded, and Val gives 0 when that value is missing.
                If Session.Item("DepartmentDatagridType") = "JournalEntries" Then
                    DeleteJournalEntry.Enabled = True
                    SaveJournal.Text = "Modify Journal Entry"
                    If Not Page.IsPostBack Then
                        objBiz = CreateObject("EasyAccess.biz")
                        DepartmentRS = objBiz.EAget("JournalEntry", "*", "JournalEntryID = " & Val(Session.Item("RecordLockDepartmentJournalEntryID")), 99999, "JournalEntryID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        If Not DepartmentRS.EOF Then
                            If Not IsDBNull(DepartmentRS.Fields("JournalEntry").Value) Then
                                JournalEntry.Text = DepartmentRS.Fields("JournalEntry").Value
                            End If
                        End If
                        DepartmentRS.Close()
                        objBiz = Nothing
                    End If
                Else
                    DeleteJournalEntry.Enabled = False
                End If
            Else
                ShowAttachment.Enabled = False
                SaveToDisk.Enabled = False
                DeleteAttachment.Enabled = False
            End If
        End If

        ' RestoreDirtyData is the last step on a first request, after every field and list above
        ' has been filled, so nothing later on that request overwrites what it sets.
        If Not Page.IsPostBack Then
            Call RestoreDirtyData()
        End If

' Normal flow falls through to this label as well, and so does any error when tracing is off. In
' both cases the method simply ends.
ErrorHandler:
    End Sub

End Class
