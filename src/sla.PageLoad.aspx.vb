Imports System.Data.SqlClient
Imports ADODB

Partial Public Class sla
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Prepares the SLA form on each request. It sends contact logins away, checks the login, and
    ''' fills the provider and receiver drop-downs (company, business unit, site, organization,
    ''' department, contact) and the module list. On the first request with
    ''' Session("RecordLockSLAID") set, it loads that SLA, its cascading drop-downs and its
    ''' holidays. Then it binds the grid, highlights a row, and enables the holiday controls only
    ''' when an SLA id is shown.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Tracing") = "False" Then
            ' When Session("Tracing") is "False", any error jumps to the empty label at the end.
            ' The rest of the load is then skipped silently, and the page shows whatever was
            ' filled so far.
            On Error GoTo errorhandler
        End If

        ' Contact and LDAP-Contact logins never reach the SLA form; they go back to their console
        ' page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' rs is reused for each list query and for the SLA row. rs2 holds the dependent queries
        ' made while an SLA loads.
        Dim rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        Dim sql As String
        ' ID is untyped and receives each late-bound EAget result before it is assigned to rs2.
        Dim ID

        ErrorMessage.Text = ""


        ' An LCID of 0 is skipped. Otherwise the session culture is set, which decides how dates
        ' from the SLA and holiday rows are turned into text.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If


        ' A missing LoggedIn value sends the user to the login page before any list is queried.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        ' StillLoggedIn checks the Agents status and, when no agent row exists, the LDAPLogin
        ' status. An LDAP-Agent login stays on the page even when the check returns False.
        If Not StillLoggedIn() Then
            If Not Session("LoginType") = "LDAP-Agent" Then
                Response.Redirect("Login.aspx")
            End If
        End If

        ' Translation runs on the first request only. On postbacks the translated captions come
        ' back with the controls' view state.
        If Session("Language") <> "English" Then
            If Not Page.IsPostBack Then
                Translate()
            End If
        End If

        ' The company list is filled only while it is empty, so postbacks that restore it from
        ' view state skip the query. Item 0 is a blank entry, and each company adds its name as
        ' text and its ID as value. The filter 1=1 matches every row, up to 99999.
        If ProviderCompany.Items.Count < 1 Then
            Dim LRS
            ProviderCompany.Items.Add(New ListItem("", ""))
            LRS = CreateObject("EasyAccess.biz")
            ' EAget receives the table, columns, filter, maximum row count and sort, followed by
            ' the caller's login type, login ID and session ID, as every query on this page does.
            rs = LRS.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Each business object is released right after its query. The recordset it returned
            ' stays open until rs.Close.
            LRS = Nothing
            If Not rs.EOF Then
                While Not rs.EOF
                    ProviderCompany.Items.Add(New ListItem(rs("CompanyName").Value, rs("CompanyID").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            LRS = Nothing
        End If

        ' Business units with no company (CompanyID 0 or null) are listed on the first request,
        ' after a blank item 0 whose value is 0.
        If Not Page.IsPostBack Then
            ProviderBusinessUnit.Items.Clear()
            ProviderBusinessUnit.Items.Add(" ")
            ProviderBusinessUnit.Items(0).Text = " "
            ProviderBusinessUnit.Items(0).Value = 0
            ' counter is the index of the item just added, so the first unit becomes item 1. Add
            ' stores the name as both text and value, and the value is then replaced with the
            ' unit's ID. Rows with a null name are skipped without moving counter.
            Dim counter As Integer = 0
            Dim BRS

            BRS = CreateObject("EasyAccess.biz")
            rs = BRS.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            BRS = Nothing
            ' An empty result leaves only the blank item.
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("BusinessUnitName").Value) Then
                        counter = counter + 1
                        ProviderBusinessUnit.Items.Add(rs("BusinessUnitName").Value)
                        ProviderBusinessUnit.Items(counter).Text = rs("BusinessUnitName").Value
                        ProviderBusinessUnit.Items(counter).Value = rs("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            BRS = Nothing
        End If

        ' Keeps at least one item in the list, because the SLA loading below writes to Items(0).
        If ProviderBusinessUnit.Items.Count < 1 Then
            ProviderBusinessUnit.Items.Add(New ListItem(" ", 0))
        End If




        If Not Page.IsPostBack Then
            ProviderSite.Items.Clear()
            ProviderSite.Items.Add(" ")
            ProviderSite.Items(0).Text = " "
            ProviderSite.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim ARS

            ARS = CreateObject("EasyAccess.biz")
            ' Sites listed here belong to neither a business unit nor a company.
            rs = ARS.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ARS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("SiteName").Value) Then
                        counter = counter + 1
                        ProviderSite.Items.Add(rs("SiteName").Value)
                        ProviderSite.Items(counter).Text = rs("SiteName").Value
                        ProviderSite.Items(counter).Value = rs("SiteID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            ARS = Nothing
        End If

        If ProviderSite.Items.Count < 1 Then
            ProviderSite.Items.Add(New ListItem(" ", 0))
        End If



        If Not Page.IsPostBack Then
            ProviderOrganization.Items.Clear()
            ProviderOrganization.Items.Add(" ")
            ProviderOrganization.Items(0).Text = " "
            ProviderOrganization.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim ARS

            ARS = CreateObject("EasyAccess.biz")
            ' Organizations listed here have no site, business unit or company.
            rs = ARS.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ARS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("OrganizationName").Value) Then
                        counter = counter + 1
                        ProviderOrganization.Items.Add(rs("OrganizationName").Value)
                        ProviderOrganization.Items(counter).Text = rs("OrganizationName").Value
                        ProviderOrganization.Items(counter).Value = rs("OrganizationID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            ARS = Nothing
        End If

        If ProviderOrganization.Items.Count < 1 Then
            ProviderOrganization.Items.Add(New ListItem(" ", 0))
        End If


        If Not Page.IsPostBack Then
            ProviderDepartment.Items.Clear()
            ProviderDepartment.Items.Add(" ")
            ProviderDepartment.Items(0).Text = " "
            ProviderDepartment.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim DRS

            DRS = CreateObject("EasyAccess.biz")
            ' Departments listed here have no company, business unit, site or organization.
            rs = DRS.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DRS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("DepartmentName").Value) Then
                        counter = counter + 1
                        ProviderDepartment.Items.Add(rs("DepartmentName").Value)
                        ProviderDepartment.Items(counter).Text = rs("DepartmentName").Value
                        ProviderDepartment.Items(counter).Value = rs("DepartmentID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            DRS = Nothing
        End If

        If ProviderDepartment.Items.Count < 1 Then
            ProviderDepartment.Items.Add(New ListItem(" ", 0))
        End If



        ' The contact lists start with one empty item. They are filled with contact IDs only while
        ' an SLA with a stored department is loaded.
        If ProviderContact.Items.Count < 1 Then
            ProviderContact.Items.Add("")
        End If

        ' The receiver lists run the same queries as the provider lists, so both sides start with
        ' the same entries.
        If ReceiverCompany.Items.Count < 1 Then
            Dim LRS
            ReceiverCompany.Items.Add(New ListItem("", ""))
            LRS = CreateObject("EasyAccess.biz")
            rs = LRS.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            LRS = Nothing
            If Not rs.EOF Then
                While Not rs.EOF
                    ReceiverCompany.Items.Add(New ListItem(rs("CompanyName").Value, rs("CompanyID").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            LRS = Nothing
        End If

        If Not Page.IsPostBack Then
            ReceiverBusinessUnit.Items.Clear()
            ReceiverBusinessUnit.Items.Add(" ")
            ReceiverBusinessUnit.Items(0).Text = " "
            ReceiverBusinessUnit.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim BRS

            BRS = CreateObject("EasyAccess.biz")
            rs = BRS.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            BRS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("BusinessUnitName").Value) Then
                        counter = counter + 1
                        ReceiverBusinessUnit.Items.Add(rs("BusinessUnitName").Value)
                        ReceiverBusinessUnit.Items(counter).Text = rs("BusinessUnitName").Value
                        ReceiverBusinessUnit.Items(counter).Value = rs("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            BRS = Nothing
        End If

        If ReceiverBusinessUnit.Items.Count < 1 Then
            ReceiverBusinessUnit.Items.Add(New ListItem(" ", 0))
        End If





        If Not Page.IsPostBack Then
            ReceiverSite.Items.Clear()
            ReceiverSite.Items.Add(" ")
            ReceiverSite.Items(0).Text = " "
            ReceiverSite.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim ARS

            ARS = CreateObject("EasyAccess.biz")
            rs = ARS.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ARS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("SiteName").Value) Then
                        counter = counter + 1
                        ReceiverSite.Items.Add(rs("SiteName").Value)
                        ReceiverSite.Items(counter).Text = rs("SiteName").Value
                        ReceiverSite.Items(counter).Value = rs("SiteID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            ARS = Nothing
        End If

        If ReceiverSite.Items.Count < 1 Then
            ReceiverSite.Items.Add(New ListItem(" ", 0))
        End If



        If Not Page.IsPostBack Then
            ReceiverOrganization.Items.Clear()
            ReceiverOrganization.Items.Add(" ")
            ReceiverOrganization.Items(0).Text = " "
            ReceiverOrganization.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim ARS

            ARS = CreateObject("EasyAccess.biz")
            rs = ARS.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ARS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("OrganizationName").Value) Then
                        counter = counter + 1
                        ReceiverOrganization.Items.Add(rs("OrganizationName").Value)
                        ReceiverOrganization.Items(counter).Text = rs("OrganizationName").Value
                        ReceiverOrganization.Items(counter).Value = rs("OrganizationID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            ARS = Nothing
        End If

        If ReceiverOrganization.Items.Count < 1 Then
            ReceiverOrganization.Items.Add(New ListItem(" ", 0))
        End If


        If Not Page.IsPostBack Then
            ReceiverDepartment.Items.Clear()
            ReceiverDepartment.Items.Add(" ")
            ReceiverDepartment.Items(0).Text = " "
            ReceiverDepartment.Items(0).Value = 0
            Dim counter As Integer = 0
            Dim DRS

            DRS = CreateObject("EasyAccess.biz")
            rs = DRS.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            DRS = Nothing
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs("DepartmentName").Value) Then
                        counter = counter + 1
                        ReceiverDepartment.Items.Add(rs("DepartmentName").Value)
                        ReceiverDepartment.Items(counter).Text = rs("DepartmentName").Value
                        ReceiverDepartment.Items(counter).Value = rs("DepartmentID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            DRS = Nothing
        End If

        If ReceiverDepartment.Items.Count < 1 Then
            ReceiverDepartment.Items.Add(New ListItem(" ", 0))
        End If

        If ReceiverContact.Items.Count < 1 Then
            ReceiverContact.Items.Add("")
        End If


        ' The module names are fixed here and added only while the list is empty. Item 0 is blank
        ' and is later overwritten with the SLA's stored module.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add(" ")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Problem")
            EAModule.Items.Add("KnownError")
            EAModule.Items.Add("Knowledgebase")
            EAModule.Items.Add("Asset")
            EAModule.Items.Add("Component")
            EAModule.Items.Add("Software")
            EAModule.Items.Add("Change")
            EAModule.Items.Add("Task")
            EAModule.Items.Add("Project")
            EAModule.Items.Add("Company")
            EAModule.Items.Add("BusinessUnit")
            EAModule.Items.Add("Site")
            EAModule.Items.Add("Organization")
            EAModule.Items.Add("Department")
            EAModule.Items.Add("Contact")
        End If

        If Not Page.IsPostBack Then
            ' Index 0 is the entry that a stored Enabled value of "TRUE" selects below.
            Enabled.SelectedIndex = 0
        End If

        Dim RecordLockSLAID = Session("RecordLockSLAID")
        ' The SLA is loaded only on the first request, so on postbacks the form keeps what the
        ' user has edited.
        If Not RecordLockSLAID Is Nothing And Not Page.IsPostBack Then
            ' The id is concatenated as it stands. The same filter is reused for the holiday query
            ' after the SLA fields are filled.
            sql = "SLAID = " & RecordLockSLAID
            Dim SRS
            Dim counter As Integer
            ' The empty second argument to CreateObject names no server, so the object is created
            ' on the local machine.
            SRS = CreateObject("EasyAccess.biz", "")
            rs = SRS.EAGet("SLA", "*", sql, 200, "SLAID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            SRS = Nothing
            ' With no matching row, nothing is filled and dbid stays empty, which keeps the
            ' holiday controls disabled further down.
            If Not (rs.EOF Or rs.BOF) Then
                ' dbid holds the loaded SLA's id for the holiday and delete handlers. Its
                ' non-empty value is what enables the holiday controls at the end of the load.
                dbid.Text = RecordLockSLAID
                ' Each field is filled only when its column is not null.
                If Not IsDBNull(rs("SLAName").Value) Then
                    Name.Text = rs("SLAName").Value
                End If
                If Not IsDBNull(rs("SLAStartCriteria").Value) Then
                    StartCriteria.Text = rs("SLAStartCriteria").Value
                End If
                If Not IsDBNull(rs("SLAEndCriteria").Value) Then
                    EndCriteria.Text = rs("SLAEndCriteria").Value
                End If
                If Not IsDBNull(rs("EAModule").Value) Then
                    ' The stored module is written into the text of the blank item 0 rather than
                    ' selected from the list. The list therefore shows it first, and since no
                    ' other item is selected, it is the selected value.
                    EAModule.Items(0).Text = rs("EAModule").Value
                End If
                If Not IsDBNull(rs("SLAMeasurement").Value) Then
                    Measurement.Text = rs("SLAMeasurement").Value
                End If
                If Not IsDBNull(rs("SLAStartTime").Value) Then
                    StartTime.Text = rs("SLAStartTime").Value
                End If
                If Not IsDBNull(rs("SLAEndTime").Value) Then
                    EndTime.Text = rs("SLAEndTime").Value
                End If
                If Not IsDBNull(rs("SLAStartDate").Value) Then
                    ' Dates come back as values and are turned into text in the session culture
                    ' set above.
                    SLAStartDate.Text = rs("SLAStartDate").Value
                End If
                If Not IsDBNull(rs("SLAEndDate").Value) Then
                    SLAEndDate.Text = rs("SLAEndDate").Value
                End If
                If Not IsDBNull(rs("SLAMonday").Value) Then
                    ' A day box is checked when the stored value matches "TRUE" and unchecked for
                    ' any other value. It is left as it was when the value is null.
                    If UCase(rs("SLAMonday").Value = "TRUE") Then
                        Monday.Checked = True
                    Else
                        Monday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("SLATuesday").Value) Then
                    If UCase(rs("SLATuesday").Value = "TRUE") Then
                        Tuesday.Checked = True
                    Else
                        Tuesday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("SLAWednesday").Value) Then
                    If UCase(rs("SLAWednesday").Value = "TRUE") Then
                        Wednesday.Checked = True
                    Else
                        Wednesday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("SLAThursday").Value) Then
                    If UCase(rs("SLAThursday").Value = "TRUE") Then
                        Thursday.Checked = True
                    Else
                        Thursday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("SLAFriday").Value) Then
                    If UCase(rs("SLAFriday").Value = "TRUE") Then
                        Friday.Checked = True
                    Else
                        Friday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("SLASaturday").Value) Then
                    If UCase(rs("SLASaturday").Value = "TRUE") Then
                        Saturday.Checked = True
                    Else
                        Saturday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("SLASunday").Value) Then
                    If UCase(rs("SLASunday").Value = "TRUE") Then
                        Sunday.Checked = True
                    Else
                        Sunday.Checked = False
                    End If
                End If
                If Not IsDBNull(rs("Enabled").Value) Then
                    ' "TRUE" selects index 0, and any other non-null value selects index 1.
                    If rs("Enabled").Value = "TRUE" Then
                        Enabled.SelectedIndex = 0
                    Else
                        Enabled.SelectedIndex = 1
                    End If
                End If
                ' As with the module, the stored company name replaces the text of blank item 0.
                ' SelectedItem, which is index 0 when nothing else is selected, now reads that
                ' name, and each query below filters by it.
                If Not IsDBNull(rs("ProviderCompany").Value) Then
                    ProviderCompany.Items.Item(0).Text = rs("ProviderCompany").Value
                    Dim CRS1
                    ' SelectedItem is checked because the queries below read its text.
                    If Not IsNothing(ProviderCompany.SelectedItem) Then
                        If Trim(ProviderCompany.SelectedItem.Text) <> "" Then
                            Dim CRS
                            CRS = CreateObject("EasyAccess.biz")
                            ' Business units are fetched by company name, and the list is rebuilt
                            ' with a blank item 0 followed by the names. Only the name column is
                            ' read, so each item's value equals its text.
                            ID = CRS.EAget("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            ' counter starts at 1 because item 0 is the blank entry, and it moves
                            ' up after each name added.
                            counter = 1
                            ProviderBusinessUnit.Items.Clear()
                            ProviderBusinessUnit.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("BusinessUnitName").Value) Then
                                        ProviderBusinessUnit.Items.Add(rs2("BusinessUnitName").Value)
                                        ProviderBusinessUnit.Items.Item(counter).Text = rs2("BusinessUnitName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            CRS = Nothing
                        End If

                        ' Sites directly under the company, with no business unit, are appended to
                        ' the unassigned sites already listed rather than replacing them.
                        CRS1 = CreateObject("EasyAccess.biz")
                        ID = CRS1.EAget("Site", "SiteName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' AND BusinessUnitID IS NULL", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        rs2 = ID
                        ' Starting at Count minus 1 makes counter plus 1 the index of the next
                        ' item. With a blank entry and 3 unassigned sites, Count is 4 and counter
                        ' is 3, so the first company site becomes item 4.
                        counter = ProviderSite.Items.Count - 1
                        If Not rs2.EOF Then
                            rs2.MoveFirst()
                            While Not rs2.EOF
                                If Not IsDBNull(rs2("SiteName").Value) Then
                                    counter = counter + 1
                                    ProviderSite.Items.Add(rs2("SiteName").Value)
                                    ProviderSite.Items.Item(counter).Text = rs2("SiteName").Value
                                End If
                                rs2.MoveNext()
                            End While
                        End If
                        ' Each rs2 result is closed before the next query reuses the variable.
                        rs2.Close()
                        CRS1 = Nothing

                        CRS1 = CreateObject("EasyAccess.biz")
                        ' Organizations directly under the company, with no business unit or site,
                        ' are appended the same way.
                        ID = CRS1.EAget("Organization", "OrganizationName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' AND BusinessUnitID IS NULL AND SiteID IS NULL", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        rs2 = ID
                        counter = ProviderOrganization.Items.Count - 1
                        If Not rs2.EOF Then
                            rs2.MoveFirst()
                            While Not rs2.EOF
                                If Not IsDBNull(rs2("OrganizationName").Value) Then
                                    counter = counter + 1
                                    ProviderOrganization.Items.Add(rs2("OrganizationName").Value)
                                    ProviderOrganization.Items.Item(counter).Text = rs2("OrganizationName").Value
                                End If
                                rs2.MoveNext()
                            End While
                        End If
                        rs2.Close()
                        CRS1 = Nothing

                    End If
                    ' Departments directly under the company, with no business unit, site or
                    ' organization, are appended to the unassigned departments.
                    CRS1 = CreateObject("EasyAccess.biz")
                    ID = CRS1.EAget("Department", "DepartmentName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' AND BusinessUnitID IS NULL AND SiteID IS NULL and OrganizationID IS NULL", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    rs2 = ID
                    counter = ProviderDepartment.Items.Count - 1
                    If Not rs2.EOF Then
                        rs2.MoveFirst()
                        While Not rs2.EOF
                            If Not IsDBNull(rs2("DepartmentName").Value) Then
                                counter = counter + 1
                                ProviderDepartment.Items.Add(rs2("DepartmentName").Value)
                                ProviderDepartment.Items.Item(counter).Text = rs2("DepartmentName").Value
                            End If
                            rs2.MoveNext()
                        End While
                    End If
                    rs2.Close()
                    CRS1 = Nothing
                End If

                ' The stored business unit goes into item 0 of the rebuilt list. Sites are then
                ' fetched for that company and unit, and the site list is cleared first, so the
                ' unassigned and company-level sites added earlier are dropped.
                If Not IsDBNull(rs("ProviderBusinessUnit").Value) Then
                    ProviderBusinessUnit.Items.Item(0).Text = rs("ProviderBusinessUnit").Value
                    If Not IsNothing(ProviderBusinessUnit.SelectedItem) Then
                        If Trim(ProviderBusinessUnit.SelectedItem.Text) <> "" Then
                            Dim ARS5
                            ARS5 = CreateObject("EasyAccess.biz")
                            ' Both names come from item 0 of their lists, which now hold the SLA's
                            ' stored company and business unit.
                            ID = ARS5.EAget("Site", "SiteName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ProviderBusinessUnit.SelectedItem.Text, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            ' counter starts at 1 once the blank item 0 has been re-added.
                            counter = 1
                            ProviderSite.Items.Clear()
                            ProviderSite.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("SiteName").Value) Then
                                        ProviderSite.Items.Add(rs2("SiteName").Value)
                                        ProviderSite.Items.Item(counter).Text = rs2("SiteName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS5 = Nothing
                        End If
                    End If
                End If

                ' The stored site goes into item 0, and the organization list is rebuilt from
                ' organizations matching the company, business unit and site names.
                If Not IsDBNull(rs("ProviderSite").Value) Then
                    ProviderSite.Items.Item(0).Text = rs("ProviderSite").Value
                    If Not IsNothing(ProviderSite.SelectedItem) Then
                        If Trim(ProviderSite.SelectedItem.Text) <> "" Then
                            Dim ARS6
                            ARS6 = CreateObject("EasyAccess.biz")
                            ID = ARS6.EAget("Organization", "OrganizationName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ProviderBusinessUnit.SelectedItem.Text, "'", "''") & "' and SiteName = '" & Replace(ProviderSite.SelectedItem.Text, "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ProviderOrganization.Items.Clear()
                            ProviderOrganization.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("OrganizationName").Value) Then
                                        ProviderOrganization.Items.Add(rs2("OrganizationName").Value)
                                        ProviderOrganization.Items.Item(counter).Text = rs2("OrganizationName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS6 = Nothing
                        End If
                    End If
                End If


                ' The stored organization goes into item 0, and the department list is rebuilt
                ' from departments matching all four names above it.
                If Not IsDBNull(rs("ProviderOrganization").Value) Then
                    ProviderOrganization.Items.Item(0).Text = rs("ProviderOrganization").Value
                    If Not IsNothing(ProviderOrganization.SelectedItem) Then
                        If Trim(ProviderOrganization.SelectedItem.Text) <> "" Then
                            Dim ARS7
                            ARS7 = CreateObject("EasyAccess.biz")
                            ID = ARS7.EAget("Department", "DepartmentName", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ProviderBusinessUnit.SelectedItem.Text, "'", "''") & "' AND SiteName = '" & Replace(ProviderSite.SelectedItem.Text, "'", "''") & "'AND OrganizationName = '" & Replace(ProviderOrganization.SelectedItem.Text, "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ProviderDepartment.Items.Clear()
                            ProviderDepartment.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("DepartmentName").Value) Then
                                        ProviderDepartment.Items.Add(rs2("DepartmentName").Value)
                                        ProviderDepartment.Items.Item(counter).Text = rs2("DepartmentName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS7 = Nothing
                        End If
                    End If
                End If

                ' The stored department goes into item 0, and the contact list is rebuilt from the
                ' IDs of contacts matching all five names.
                If Not IsDBNull(rs("ProviderDepartment").Value) Then
                    ProviderDepartment.Items.Item(0).Text = rs("ProviderDepartment").Value
                    If Not IsNothing(ProviderDepartment.SelectedItem) Then
                        If Trim(ProviderDepartment.SelectedItem.Text) <> "" Then
                            Dim ARS8
                            ARS8 = CreateObject("EasyAccess.biz")
                            ID = ARS8.EAget("Contact", "ContactID", "CompanyName = '" & Replace(ProviderCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ProviderBusinessUnit.SelectedItem.Text, "'", "''") & "' and SiteName = '" & Replace(ProviderSite.SelectedItem.Text, "'", "''") & "' AND OrganizationName = '" & Replace(ProviderOrganization.SelectedItem.Text, "'", "''") & "' AND DepartmentName = '" & Replace(ProviderDepartment.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ProviderContact.Items.Clear()
                            ProviderContact.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("ContactID").Value) Then
                                        ProviderContact.Items.Add(rs2("ContactID").Value)
                                        ProviderContact.Items.Item(counter).Text = rs2("ContactID").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS8 = Nothing
                        End If
                    End If
                End If

                ' The stored contact is shown by writing it into the text of item 0. An empty item
                ' is added first when the list is empty, and that item is then selected.
                If Not IsDBNull(rs("ProviderContact").Value) Then
                    If ProviderContact.Items.Count = 0 Then
                        ProviderContact.Items.Add("")
                    End If
                    ' Selecting index 0 makes the overwritten item the one posted back with the
                    ' form.
                    ProviderContact.SelectedIndex = 0
                    ProviderContact.SelectedItem.Text = rs("ProviderContact").Value
                End If

                ' The receiver fields are loaded with the same cascade as the provider fields,
                ' using the receiver lists and the stored receiver names.
                If Not IsDBNull(rs("ReceiverCompany").Value) Then
                    ReceiverCompany.Items.Item(0).Text = rs("ReceiverCompany").Value
                    Dim CRS2
                    If Not IsNothing(ReceiverCompany.SelectedItem) Then
                        If Trim(ReceiverCompany.SelectedItem.Text) <> "" Then
                            Dim ARS9
                            ARS9 = CreateObject("EasyAccess.biz")
                            ID = ARS9.EAget("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ReceiverBusinessUnit.Items.Clear()
                            ReceiverBusinessUnit.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("BusinessUnitName").Value) Then
                                        ReceiverBusinessUnit.Items.Add(rs2("BusinessUnitName").Value)
                                        ReceiverBusinessUnit.Items.Item(counter).Text = rs2("BusinessUnitName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS9 = Nothing
                        End If
                        ' Company-level receiver sites are appended to the unassigned ones, as on
                        ' the provider side.
                        CRS2 = CreateObject("EasyAccess.biz")
                        ID = CRS2.EAget("Site", "SiteName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' AND BusinessUnitID IS NULL", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        rs2 = ID
                        counter = ReceiverSite.Items.Count - 1
                        If Not rs2.EOF Then
                            rs2.MoveFirst()
                            While Not rs2.EOF
                                If Not IsDBNull(rs2("SiteName").Value) Then
                                    counter = counter + 1
                                    ReceiverSite.Items.Add(rs2("SiteName").Value)
                                    ReceiverSite.Items.Item(counter).Text = rs2("SiteName").Value
                                End If
                                rs2.MoveNext()
                            End While
                        End If
                        rs2.Close()
                        CRS2 = Nothing

                        ' Receiver organizations under the company alone are appended to the
                        ' unassigned ones in the same way.
                        CRS2 = CreateObject("EasyAccess.biz")
                        ID = CRS2.EAget("Organization", "OrganizationName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' AND BusinessUnitID IS NULL AND SiteID IS NULL", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        rs2 = ID
                        counter = ReceiverOrganization.Items.Count - 1
                        If Not rs2.EOF Then
                            rs2.MoveFirst()
                            While Not rs2.EOF
                                If Not IsDBNull(rs2("OrganizationName").Value) Then
                                    counter = counter + 1
                                    ReceiverOrganization.Items.Add(rs2("OrganizationName").Value)
                                    ReceiverOrganization.Items.Item(counter).Text = rs2("OrganizationName").Value
                                End If
                                rs2.MoveNext()
                            End While
                        End If
                        rs2.Close()
                        CRS2 = Nothing

                    End If
                    ' Receiver departments under the company alone are appended to the unassigned
                    ' departments.
                    CRS2 = CreateObject("EasyAccess.biz")
                    ID = CRS2.EAget("Department", "DepartmentName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' AND BusinessUnitID IS NULL AND SiteID IS NULL and OrganizationID IS NULL", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    rs2 = ID
                    counter = ReceiverDepartment.Items.Count - 1
                    If Not rs2.EOF Then
                        rs2.MoveFirst()
                        While Not rs2.EOF
                            If Not IsDBNull(rs2("DepartmentName").Value) Then
                                counter = counter + 1
                                ReceiverDepartment.Items.Add(rs2("DepartmentName").Value)
                                ReceiverDepartment.Items.Item(counter).Text = rs2("DepartmentName").Value
                            End If
                            rs2.MoveNext()
                        End While
                    End If
                    rs2.Close()
                    CRS2 = Nothing
                End If

                ' A stored receiver business unit replaces the receiver site list with the sites
                ' matching both the company and unit names.
                If Not IsDBNull(rs("ReceiverBusinessUnit").Value) Then
                    ReceiverBusinessUnit.Items.Item(0).Text = rs("ReceiverBusinessUnit").Value
                    If Not IsNothing(ReceiverBusinessUnit.SelectedItem) Then
                        If Trim(ReceiverBusinessUnit.SelectedItem.Text) <> "" Then
                            Dim ARS5
                            ARS5 = CreateObject("EasyAccess.biz")
                            ID = ARS5.EAget("Site", "SiteName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ReceiverBusinessUnit.SelectedItem.Text, "'", "''") & "'", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ReceiverSite.Items.Clear()
                            ReceiverSite.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("SiteName").Value) Then
                                        ReceiverSite.Items.Add(rs2("SiteName").Value)
                                        ReceiverSite.Items.Item(counter).Text = rs2("SiteName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS5 = Nothing
                        End If
                    End If
                End If

                ' A stored receiver site rebuilds the receiver organization list from the three
                ' names above it.
                If Not IsDBNull(rs("ReceiverSite").Value) Then
                    ReceiverSite.Items.Item(0).Text = rs("ReceiverSite").Value
                    If Not IsNothing(ReceiverSite.SelectedItem) Then
                        If Trim(ReceiverSite.SelectedItem.Text) <> "" Then
                            Dim ARS6
                            ARS6 = CreateObject("EasyAccess.biz")
                            ID = ARS6.EAget("Organization", "OrganizationName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ReceiverBusinessUnit.SelectedItem.Text, "'", "''") & "' and SiteName = '" & Replace(ReceiverSite.SelectedItem.Text, "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ReceiverOrganization.Items.Clear()
                            ReceiverOrganization.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("OrganizationName").Value) Then
                                        ReceiverOrganization.Items.Add(rs2("OrganizationName").Value)
                                        ReceiverOrganization.Items.Item(counter).Text = rs2("OrganizationName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS6 = Nothing
                        End If
                    End If
                End If

                ' A stored receiver organization rebuilds the receiver department list from the
                ' four names above it.
                If Not IsDBNull(rs("ReceiverOrganization").Value) Then
                    ReceiverOrganization.Items.Item(0).Text = rs("ReceiverOrganization").Value
                    If Not IsNothing(ReceiverOrganization.SelectedItem) Then
                        If Trim(ReceiverOrganization.SelectedItem.Text) <> "" Then
                            Dim ARS7
                            ARS7 = CreateObject("EasyAccess.biz")
                            ID = ARS7.EAget("Department", "DepartmentName", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ReceiverBusinessUnit.SelectedItem.Text, "'", "''") & "' AND SiteName = '" & Replace(ReceiverSite.SelectedItem.Text, "'", "''") & "'AND OrganizationName = '" & Replace(ReceiverOrganization.SelectedItem.Text, "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ReceiverDepartment.Items.Clear()
                            ReceiverDepartment.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("DepartmentName").Value) Then
                                        ReceiverDepartment.Items.Add(rs2("DepartmentName").Value)
                                        ReceiverDepartment.Items.Item(counter).Text = rs2("DepartmentName").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS7 = Nothing
                        End If
                    End If
                End If

                ' A stored receiver department rebuilds the receiver contact list from contact IDs
                ' matching all five names.
                If Not IsDBNull(rs("ReceiverDepartment").Value) Then
                    ReceiverDepartment.Items.Item(0).Text = rs("ReceiverDepartment").Value
                    If Not IsNothing(ReceiverDepartment.SelectedItem) Then
                        If Trim(ReceiverDepartment.SelectedItem.Text) <> "" Then
                            Dim ARS8
                            ARS8 = CreateObject("EasyAccess.biz")
                            ID = ARS8.EAget("Contact", "ContactID", "CompanyName = '" & Replace(ReceiverCompany.SelectedItem.Text, "'", "''") & "' And BusinessUnitName = '" & Replace(ReceiverBusinessUnit.SelectedItem.Text, "'", "''") & "' and SiteName = '" & Replace(ReceiverSite.SelectedItem.Text, "'", "''") & "' AND OrganizationName = '" & Replace(ReceiverOrganization.SelectedItem.Text, "'", "''") & "' AND DepartmentName = '" & Replace(ReceiverDepartment.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            rs2 = ID
                            counter = 1
                            ReceiverContact.Items.Clear()
                            ReceiverContact.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                While Not rs2.EOF
                                    If Not IsDBNull(rs2("ContactID").Value) Then
                                        ReceiverContact.Items.Add(rs2("ContactID").Value)
                                        ReceiverContact.Items.Item(counter).Text = rs2("ContactID").Value
                                        counter = counter + 1
                                    End If
                                    rs2.MoveNext()
                                End While
                            End If
                            rs2.Close()
                            ARS8 = Nothing
                        End If
                    End If
                End If

                ' The stored receiver contact is shown in item 0, as for the provider contact.
                If Not IsDBNull(rs("ReceiverContact").Value) Then
                    If ReceiverContact.Items.Count = 0 Then
                        ReceiverContact.Items.Add("")
                    End If
                    ReceiverContact.SelectedIndex = 0
                    ReceiverContact.SelectedItem.Text = rs("ReceiverContact").Value
                End If

            End If
            ' The SLA recordset is closed whether or not a row was found.
            rs.Close()
            SRS = Nothing

            SRS = CreateObject("EasyAccess.biz", "")
            ' The holidays of the same SLA, up to 200, are listed in date order. Rows with a null
            ' date are skipped.
            rs = SRS.EAget("SLAHolidays", "*", sql, 200, "SLAHolidayDate", Session("LoginType"), Session("LoginID"), Session.SessionID)
            SRS = Nothing
            Do Until rs.EOF
                If Not IsDBNull(rs("SLAHolidayDate").Value) Then
                    ' The date is added as text in the session culture. DeleteHoliday_Click later
                    ' puts the selected item's text back into its delete filter to match
                    ' SLAHolidayDate.
                    Holidays.Items.Add(rs("SLAHolidayDate").Value)
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            SRS = Nothing

        End If


        ' The exact name "Default SLA" locks the name box, and DeleteSLA_Click refuses to delete
        ' an SLA with that name.
        If Name.Text = "Default SLA" Then
            Name.Enabled = False
        End If


        ' The grid's page comes from Session("SLAPageIndex") before binding. The delete and clear
        ' handlers remove that key and reset the page to 0.
        If Not IsNothing(Session("SLAPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("SLAPageIndex")
        End If
        ' BindData runs on every request, both the first load and postbacks, after the page index
        ' is set.
        BindData()

        ' HighlightedSLAID is used as a row index on the current grid page, not as an SLA id. The
        ' selected row gets a gray background and white text, and the save button's caption
        ' becomes the translated "Modify".
        If Not IsNothing(Session("HighlightedSLAID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedSLAID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
            SaveSLA.Text = Application.Item((Session("Language")) & " Modify")
        End If

        ' A non-empty dbid enables the holiday entry controls and the buttons that open
        ' SLAAssociations.aspx and SLAAttachments.aspx. Otherwise all of them are disabled.
        If dbid.Text <> "" Then
            Holiday.Enabled = True
            Holidays.Enabled = True
            Description.Enabled = True
            AddHoliday.Enabled = True
            DeleteHoliday.Enabled = True
            Button9.Enabled = True
            Button10.Enabled = True
        Else
            Holiday.Enabled = False
            Holidays.Enabled = False
            Description.Enabled = False
            AddHoliday.Enabled = False
            DeleteHoliday.Enabled = False
            Button10.Enabled = False
            Button9.Enabled = False
        End If

        ' Exit Sub keeps the normal path from reaching the label. The handler is empty, so a
        ' caught error leaves no message on the page.
        Exit Sub
errorhandler:

    End Sub

End Class
