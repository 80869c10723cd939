' Builds the organization maintenance form on every request. It checks the session, then fills the
' lookup drop-downs from a late-bound EasyAccess.biz object that returns ADODB recordsets. On the
' first load of an existing organization, it copies that record into the form and chains the
' company, business unit and site lists from it. Nearly all shared state lives in Session:
' RecordLockOrganizationID picks the record, OrganizationDatagridType picks the visible panel
' (journal entries, attributes or attachments), and the page index and highlighted row restore the
' grid. The order matters: lists must have an item 0 before record values overwrite it, panel
' switches run before BindData, the grid highlight runs after it, and RestoreDirtyData runs last.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.ComponentModel

Partial Public Class f : Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first load and postback alike, so each block below is guarded either
    ''' by Page.IsPostBack or by an empty-items check to avoid re-querying lists that view state may
    ''' already have restored.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The error handler is armed only when the session holds the string "False"; if Tracing is
        ' missing or any other value, errors propagate normally. When it is armed, the first
        ' failing statement jumps to L0 and every later step of the load is silently skipped.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Cleared on each request so a message from an earlier postback does not linger.
        ErrorMessage.Text = ""

        ' A missing or zero LCID leaves the session locale alone; otherwise it is applied before
        ' any values below are turned into text, such as the date fields.
        If Not (IsNothing(Session("LCID"))) Then
            If Session("LCID") <> 0 Then
                System.Web.HttpContext.Current.Session.LCID() = Session("LCID")
            End If
        End If

        ' Response.Redirect with only a URL ends the current response, so none of the loading
        ' below runs for a session that has lost its LoggedIn flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' InStr returns 0 when the text is absent, so "< 1" means the referring page is not
        ' Company.aspx. Only then, on a first load, is the referrer remembered as LastPage.
        If Not (Page.IsPostBack) AndAlso Request.UrlReferrer IsNot Nothing AndAlso (InStr(Request.UrlReferrer.ToString, "Company.aspx") < 1) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        If Not (Page.IsPostBack) Then LoadToolTips()

        ' The button caption is looked up in Application under the language name plus a phrase.
        ' For example, Language "English" reads the key "English Back to Incident", then appends a
        ' space and the incident ID.
        If Not (IsNothing(Session("RecordLockIncidentID"))) Then
            GoBackButton.Visible = True
            GoBackButton.Text = Application.Item(Session("Language") & " Back to Incident") & " " & Session("RecordLockIncidentID")
        End If

        ' Appt and RowCounter are typed Object, so the calls on Appt and the arithmetic on
        ' RowCounter are resolved at run time.
        Dim Appt As Object
        Dim oRs As New ADODB.Recordset
        Dim oRs1 As New ADODB.Recordset
        Dim RowCounter As Object = 0

        ' Each lookup list is filled only while it has no items, and it always starts with a
        ' single blank entry. That entry is item 0, which the record-loading block later
        ' overwrites with the stored value.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            ' A fresh COM instance is created for each query and released by setting the variable
            ' to Nothing after the recordset is closed.
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    ' Only the state text is added, so each item's value equals its text.
                    State.Items.Add(New ListItem(oRs.Fields("State").Value))
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   'End If State.Items.Count < 1

        ' Same pattern as the state list. Adding a plain string leaves the item's value unset, so
        ' Value reads back as the text.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    Status.Items.Add(oRs.Fields("CompanyStatus").Value)
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   'End If Status.Items.Count < 1

        ' The first argument, "Organization", is passed along with the login data; the list shows
        ' SLA names only.
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.getSLAShortList("Organization", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    SLA.Items.Add(oRs.Fields("SLAName").Value)
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   'End If SLA.Items.Count < 1

        If Category.Items.Count < 1 Then
            Category.Items.Add(" ")
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.getCompanyCategoryList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    Category.Items.Add(oRs.Fields("CompanyCategory").Value)
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   'End If Category.Items.Count < 1

        If Connectivity.Items.Count < 1 Then
            Connectivity.Items.Add(" ")
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.getConnectivityList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    Connectivity.Items.Add(oRs.Fields("Connectivity").Value)
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   'End If Connectivity.Items.Count < 1

        ' The blank entry carries value 0 so later checks can treat "0" as no company. The "1=1"
        ' filter passes every company, capped at 99999 rows and ordered by name.
        If CompanyDropDown.Items.Count < 1 Then
            CompanyDropDown.Items.Add(New ListItem("", 0))
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                Do While Not (oRs.EOF)
                    CompanyDropDown.Items.Add(New ListItem(oRs.Fields("CompanyName").Value, oRs.Fields("CompanyID").Value))
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            Appt = Nothing
        End If

        ' Rebuilt from scratch on each first load and left to view state on postbacks. It
        ' initially offers only business units whose company is 0 or null.
        If Not (Page.IsPostBack) Then
            BusinessUnitDropDown.Items.Clear()
            BusinessUnitDropDown.Items.Add(" ")
            BusinessUnitDropDown.Items(0).Text = " "
            BusinessUnitDropDown.Items(0).Value = 0
            ' RowCounter tracks the index of the item just added, because rows with a null name
            ' are skipped. For example, if row 1 is null and row 2 is a unit with ID 7, RowCounter
            ' becomes 1, and Items(1) gets that name and value 7.
            RowCounter = 0
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    If Not (IsDBNull(oRs.Fields("BusinessUnitName").Value)) Then
                        RowCounter = RowCounter + 1
                        BusinessUnitDropDown.Items.Add(oRs.Fields("BusinessUnitName").Value)
                        BusinessUnitDropDown.Items(RowCounter).Text = oRs.Fields("BusinessUnitName").Value
                        BusinessUnitDropDown.Items(RowCounter).Value = oRs.Fields("BusinessUnitID").Value
                    End If
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   ' If Not (Page.IsPostBack)

        ' Guarantees at least one item, because later code reads SelectedItem.Text from this list
        ' without a null check.
        If BusinessUnitDropDown.Items.Count < 1 Then BusinessUnitDropDown.Items.Add(New ListItem(" ", 0))

        ' Same rebuild as the business unit list, limited to sites with neither a business unit
        ' nor a company.
        If Not (Page.IsPostBack) Then
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            RowCounter = 0
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    If Not (IsDBNull(oRs.Fields("SiteName").Value)) Then
                        RowCounter = RowCounter + 1
                        SiteDropDown.Items.Add(oRs.Fields("SiteName").Value)
                        SiteDropDown.Items(RowCounter).Text = oRs.Fields("SiteName").Value
                        SiteDropDown.Items(RowCounter).Value = oRs.Fields("SiteID").Value
                    End If
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing
        End If   'If Not (Page.IsPostBack)

        If SiteDropDown.Items.Count < 1 Then SiteDropDown.Items.Add(New ListItem(" ", 0))

        ' Department and contact lists are filled only when a record is loaded. The placeholder
        ' gives them a selectable item for a new organization.
        If DepartmentDropDown.Items.Count < 1 Then DepartmentDropDown.Items.Add(New ListItem(" ", 0))
        If ContactDropDown.Items.Count < 1 Then ContactDropDown.Items.Add(New ListItem(" ", 0))

        ' Translation runs once per first load for any language other than English; on postbacks,
        ' the translated texts come back through view state.
        If (Session("Language") <> "English") And Not (Page.IsPostBack) Then
            Translate()
        End If

        ' For a new organization on first load, the journal entry controls are shown while the
        ' attribute and attachment controls are hidden. The buttons that switch panels are
        ' disabled until a record exists.
        If (Not (Page.IsPostBack)) And IsNothing(Session("RecordLockOrganizationID")) Then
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

        ' The attribute list is filled by raw SQL through EASelect. It lists distinct predefined
        ' attribute names for the 'Contact' module, each with value equal to text, and skips null
        ' names.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            Appt = CreateObject("EasyAccess.biz")
            oRs = Appt.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                oRs.MoveFirst()
                Do While Not (oRs.EOF)
                    If Not (IsDBNull(oRs.Fields("AttributeName").Value)) Then AttributesList.Items.Add(New ListItem(oRs.Fields("AttributeName").Value, oRs.Fields("AttributeName").Value))
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            Appt = Nothing
        End If

        ' Gives the values list one empty item so it is never empty before an attribute is picked.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        SetLoginView()

        Dim ObjectID As Object
        Dim oRs3 As Object
        ' A session-held organization ID means an existing record is being edited. Its absence
        ' means a new one is being entered.
        ObjectID = Session("RecordLockOrganizationID")

        ' Record values are copied into the form only on first load; on postbacks, the user's
        ' edits in the controls are kept.
        If ObjectID Is Nothing = False And Not Page.IsPostBack Then
            Appt = CreateObject("EasyAccess.biz")
            ' The ID is concatenated straight into the filter text, e.g. ID 12 gives
            ' "OrganizationID = 12".
            oRs = Appt.EAGet("Organization", "*", "OrganizationID = " & ObjectID, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs.EOF) Then
                ' The name goes into the text box as stored, but is HTML-encoded for the heading
                ' label. The same name is kept in Session as OriginalOrganizationName.
                If Not (IsDBNull(oRs.Fields("OrganizationName").Value)) Then
                    Name.Text = oRs.Fields("OrganizationName").Value
                    Label1.Text = Application.Item(Session("Language") & " Organization") & " " & Server.HtmlEncode(oRs.Fields("OrganizationName").Value)
                    Session.Remove("OriginalOrganizationName")
                    Session.Add("OriginalOrganizationName", oRs.Fields("OrganizationName").Value)
                End If
                If Not (IsDBNull(oRs.Fields("OrganizationID").Value)) Then DBID.Text = oRs.Fields("OrganizationID").Value
                If Not (IsDBNull(oRs.Fields("StreetAddress").Value)) Then Address.Text = oRs.Fields("StreetAddress").Value
                If Not (IsDBNull(oRs.Fields("City").Value)) Then City.Text = oRs.Fields("City").Value
                ' The stored state replaces blank item 0 and is selected, so it shows without
                ' needing to match an entry in the loaded list.
                If Not (IsDBNull(oRs.Fields("StateProv").Value)) Then
                    State.Items(0).Text = oRs.Fields("StateProv").Value
                    State.Items(0).Value = oRs.Fields("StateProv").Value
                    State.SelectedIndex = 0
                End If
                If Not (IsDBNull(oRs.Fields("Country").Value)) Then Country.Text = oRs.Fields("Country").Value
                If Not (IsDBNull(oRs.Fields("PCode").Value)) Then Zip.Text = oRs.Fields("PCode").Value
                If Not (IsDBNull(oRs.Fields("WebSite").Value)) Then Website.Text = oRs.Fields("WebSite").Value
                If Not (IsDBNull(oRs.Fields("Phone").Value)) Then Phone.Text = oRs.Fields("Phone").Value
                If Not (IsDBNull(oRs.Fields("Fax").Value)) Then Fax.Text = oRs.Fields("Fax").Value
                ' Status and Category set only the text of item 0. Because their values were never
                ' set explicitly, Value follows the text, and with no other selection item 0 is
                ' what shows.
                If Not (IsDBNull(oRs.Fields("Status").Value)) Then Status.Items(0).Text = oRs.Fields("Status").Value
                If Not (IsDBNull(oRs.Fields("Category").Value)) Then Category.Items(0).Text = oRs.Fields("Category").Value
                If Not (IsDBNull(oRs.Fields("Connectivity").Value)) Then
                    Connectivity.Items(0).Text = oRs.Fields("Connectivity").Value
                    Connectivity.Items(0).Value = oRs.Fields("Connectivity").Value
                    Connectivity.SelectedIndex = 0
                End If
                If Not (IsDBNull(oRs.Fields("Vendor").Value)) Then Vendor.Text = oRs.Fields("Vendor").Value
                If Not (IsDBNull(oRs.Fields("Comments").Value)) Then Comment.Text = oRs.Fields("Comments").Value
                If Not (IsDBNull(oRs.Fields("SLAName").Value)) Then
                    SLA.Items(0).Text = oRs.Fields("SLAName").Value
                    SLA.Items(0).Value = oRs.Fields("SLAName").Value
                    SLA.SelectedIndex = 0
                End If
                ' Date columns are converted to text implicitly, so their format follows the
                ' session locale set earlier.
                If Not (IsDBNull(oRs.Fields("StartDate").Value)) Then StartDate.Text = oRs.Fields("StartDate").Value
                If Not (IsDBNull(oRs.Fields("EndDate").Value)) Then EndDate.Text = oRs.Fields("EndDate").Value
                If Not (IsDBNull(oRs.Fields("ExpiryDate").Value)) Then ExpiryDate.Text = oRs.Fields("ExpiryDate").Value
                If Not (IsDBNull(oRs.Fields("RenewalDate").Value)) Then RenewalDate.Text = oRs.Fields("RenewalDate").Value
            End If

            ' The company list is rebuilt so the record's company comes first and is therefore the
            ' selected item. It is followed by the blank value-0 entry, then every company. For
            ' example, company ID 4 yields [company 4, blank/0, all companies…].
            CompanyDropDown.Items.Clear()
            If Not (IsDBNull(oRs.Fields("CompanyName").Value)) And Not (IsDBNull(oRs.Fields("CompanyID").Value)) Then
                CompanyDropDown.Items.Add(New ListItem(oRs.Fields("CompanyName").Value, oRs.Fields("CompanyID").Value))
            End If
            CompanyDropDown.Items.Add(New ListItem("", 0))
            oRs3 = CreateObject("EasyAccess.biz")
            oRs1 = oRs3.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (oRs1.EOF) Then
                Do While Not (oRs1.EOF)
                    CompanyDropDown.Items.Add(New ListItem(oRs1.Fields("CompanyName").Value, oRs1.Fields("CompanyID").Value))
                    oRs1.MoveNext()
                Loop
            End If
            oRs1.Close()
            oRs3 = Nothing

            ' Business units follow the same shape: the record's unit first, then a blank entry
            ' with value 0, then units chosen by the selected company.
            BusinessUnitDropDown.Items.Clear()
            If Not (IsDBNull(oRs.Fields("BusinessUnitName").Value)) And Not (IsDBNull(oRs.Fields("BusinessUnitID").Value)) Then
                BusinessUnitDropDown.Items.Add(New ListItem(oRs.Fields("BusinessUnitName").Value, oRs.Fields("BusinessUnitID").Value))
            End If
            BusinessUnitDropDown.Items.Add(New ListItem("", 0))

            'Populate the associated BusinessUnitDropDown 
            If Not (IsNothing(CompanyDropDown.SelectedItem)) Then   'Do not proceed if nothing is in the box
                ' Only a numeric, non-zero company value triggers the company-specific query, so
                ' the blank value-0 entry falls through to the unassigned-units block below.
                If IsNumeric(CompanyDropDown.SelectedItem.Value) Then   'Only proceed is selection is a number
                    If CompanyDropDown.SelectedItem.Value <> 0 Then   'Do not proceed if a blank line is selected
                        oRs3 = CreateObject("EasyAccess.biz")
                        oRs1 = oRs3.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not (oRs1.EOF) Then
                            Do While Not (oRs1.EOF)
                                If Not (IsDBNull(oRs1.Fields("BusinessUnitName").Value)) And Not (IsDBNull(oRs1.Fields("BusinessUnitID").Value)) Then
                                    BusinessUnitDropDown.Items.Add(New ListItem(oRs1.Fields("BusinessUnitName").Value, oRs1.Fields("BusinessUnitID").Value))
                                End If
                                oRs1.MoveNext()
                            Loop
                        End If
                        oRs1.Close()
                        oRs3 = Nothing
                    End If   'If CompanyDropDown.SelectedItem.Value <> 0
                End If   'If IsNumeric(CompanyDropDown.SelectedItem.Value)
            End If   'If Not (IsNothing(CompanyDropDown.SelectedItem))

            'If an empty CompanyDropDown is selected then populate the associated BusinessUnitDropDown  with BusinessUnits that do not have an associated Company
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                ' Reached when the selected company text is blank, for example when the record has
                ' no company and the blank entry became the first item. Units with company 0 or
                ' null are added.
                oRs3 = CreateObject("EasyAccess.biz")
                oRs1 = oRs3.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not (oRs1.EOF) Then
                    Do While Not (oRs1.EOF)
                        If Not (IsDBNull(oRs1.Fields("BusinessUnitName").Value)) And Not (IsDBNull(oRs1.Fields("BusinessUnitID").Value)) Then
                            BusinessUnitDropDown.Items.Add(New ListItem(oRs1.Fields("BusinessUnitName").Value, oRs1.Fields("BusinessUnitID").Value))
                        End If
                        oRs1.MoveNext()
                    Loop
                End If
                oRs1.Close()
                oRs3 = Nothing
            End If

            ' Sites are layered on top of the record's site and a blank value-0 entry. First come
            ' sites of the selected business unit, then company sites without a unit, then fully
            ' unassigned sites when both selections are blank.
            SiteDropDown.Items.Clear()
            If Not (IsDBNull(oRs.Fields("SiteName").Value)) And Not (IsDBNull(oRs.Fields("SiteID").Value)) Then
                SiteDropDown.Items.Add(New ListItem(oRs.Fields("SiteName").Value, oRs.Fields("SiteID").Value))
            End If
            SiteDropDown.Items.Add(New ListItem("", 0))

            'Populate the associated SiteDropDown 
            If Not (IsNothing(BusinessUnitDropDown.SelectedItem)) Then   'Do not proceed if nothing is in the box
                If IsNumeric(BusinessUnitDropDown.SelectedItem.Value) Then   'Only proceed is selection is a number
                    ' This query has no zero check, so a blank business unit (value "0") lists
                    ' sites whose BusinessUnitID is 0.
                    oRs3 = CreateObject("EasyAccess.biz")
                    oRs1 = oRs3.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & Trim(BusinessUnitDropDown.SelectedItem.Value), 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not (oRs1.EOF) Then
                        Do While Not (oRs1.EOF)
                            If Not (IsDBNull(oRs1.Fields("SiteName").Value)) And Not (IsDBNull(oRs1.Fields("SiteID").Value)) Then
                                SiteDropDown.Items.Add(New ListItem(oRs1.Fields("SiteName").Value, oRs1.Fields("SiteID").Value))
                            End If
                            oRs1.MoveNext()
                        Loop
                    End If
                    oRs1.Close()
                    oRs3 = Nothing
                End If   'If IsNumeric(BusinessUnitDropDown.SelectedItem.Value)
            End If   'If Not (IsNothing(BusinessUnitDropDown.SelectedItem))

            'Populate the associated SiteDropDown 
            If Not (IsNothing(CompanyDropDown.SelectedItem)) Then   'Do not proceed if nothing is in the box
                If IsNumeric(CompanyDropDown.SelectedItem.Value) Then   'Only proceed is selection is a number
                    ' Adds the selected company's sites that are not tied to any business unit.
                    ' The company value is placed unquoted into the filter.
                    oRs3 = CreateObject("EasyAccess.biz")
                    oRs1 = oRs3.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CompanyDropDown.SelectedItem.Value & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not (oRs1.EOF) Then
                        Do While Not (oRs1.EOF)
                            If Not (IsDBNull(oRs1.Fields("SiteName").Value)) And Not (IsDBNull(oRs1.Fields("SiteID").Value)) Then
                                SiteDropDown.Items.Add(New ListItem(oRs1.Fields("SiteName").Value, oRs1.Fields("SiteID").Value))
                            End If
                            oRs1.MoveNext()
                        Loop
                    End If
                End If   'If IsNumeric(CompanyDropDown.SelectedItem.Value) Then  'Only proceed is selection is a number
            End If   'If Not (IsNothing(CompanyDropDown.SelectedItem))
            oRs1.Close()
            oRs3 = Nothing

            'If an empty CompanyDropDown and an empty BusinessUnitDropDown are selected, then add the
            'Sites to the SiteDropDown that have neither an associated Company nor an associated BusinessUnit

            If (Trim(CompanyDropDown.SelectedItem.Text) = "") And (Trim(BusinessUnitDropDown.SelectedItem.Text) = "") Then
                ' Only when both the company and business unit selections are blank are sites with
                ' neither link added.
                oRs3 = CreateObject("EasyAccess.biz")
                oRs1 = oRs3.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not (oRs1.EOF) Then
                    Do While Not (oRs1.EOF)
                        If Not (IsDBNull(oRs1.Fields("SiteName").Value)) And Not (IsDBNull(oRs1.Fields("SiteID").Value)) Then
                            SiteDropDown.Items.Add(New ListItem(oRs1.Fields("SiteName").Value, oRs1.Fields("SiteID").Value))
                        End If
                        oRs1.MoveNext()
                    Loop
                End If
                oRs1.Close()
                oRs3 = Nothing
            End If

            oRs.Close()
            Appt = Nothing

            Appt = CreateObject("EasyAccess.biz")
            ' Departments of this organization are appended after the placeholder. The blank item
            ' is added only if the list is empty, so RowCounter starting at 0 matches item indexes
            ' only when exactly one item precedes the new rows.
            oRs = Appt.EAget("Department d", "d.DepartmentID, d.DepartmentName", "d.OrganizationID = " & ObjectID, 99999, "d.DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            RowCounter = 0
            If Not (oRs.EOF) Then
                If (DepartmentDropDown.Items.Count = 0) Then DepartmentDropDown.Items.Add("")
                Do While Not (oRs.EOF)
                    If Not (IsDBNull(oRs.Fields("DepartmentName").Value)) And Not (IsDBNull(oRs.Fields("DepartmentID").Value)) Then
                        RowCounter = RowCounter + 1
                        DepartmentDropDown.Items.Add(oRs.Fields("DepartmentName").Value)
                        DepartmentDropDown.Items(RowCounter).Text = oRs.Fields("DepartmentName").Value
                        DepartmentDropDown.Items(RowCounter).Value = oRs.Fields("DepartmentID").Value
                    End If
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing

            Appt = CreateObject("EasyAccess.biz")
            ' Contacts are listed as "First Last" and ordered by last name, then first name. A row
            ' missing either name or the ID is skipped and does not advance RowCounter.
            oRs = Appt.EAget("Contact", "ContactID, FirstName, LastName", "OrganizationID = " & ObjectID, 99999, "LastName, FirstName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            RowCounter = 0
            If Not (oRs.EOF) Then
                If (ContactDropDown.Items.Count = 0) Then ContactDropDown.Items.Add("")
                Do While Not (oRs.EOF)
                    If Not (IsDBNull(oRs.Fields("FirstName").Value)) And Not (IsDBNull(oRs.Fields("LastName").Value)) And Not (IsDBNull(oRs.Fields("ContactID").Value)) Then
                        RowCounter = RowCounter + 1
                        ContactDropDown.Items.Add(oRs.Fields("FirstName").Value & " " & oRs.Fields("LastName").Value)
                        ContactDropDown.Items(RowCounter).Text = oRs.Fields("FirstName").Value & " " & oRs.Fields("LastName").Value
                        ContactDropDown.Items(RowCounter).Value = oRs.Fields("ContactID").Value
                    End If
                    oRs.MoveNext()
                Loop
            End If   'If Not (oRs.EOF)
            oRs.Close()
            Appt = Nothing

            ' With a record loaded, the save button caption switches to the translated "Modify"
            ' text, and the tab buttons for related data are enabled.
            SaveCompany.Text = Application.Item(Session("Language") & " Modify")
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
            DeleteCompany.Enabled = True
            ' The active panel's own button is disabled while the other panels' buttons stay
            ' enabled. Any type other than Attributes or Attachments, including "Clear", falls
            ' back to the journal entry panel.
            If (Session("OrganizationDatagridType") = "JournalEntries") Then
                JournalEntry.Visible = True
                SaveJournal.Visible = True
                DeleteJournalEntry.Visible = True
                DeleteJournalEntryYes.Visible = True
                DeleteJournalEntryNo.Visible = True
                JournalEntriesButton.Enabled = False
                JournalEntry.Enabled = True
            ElseIf (Session("OrganizationDatagridType") = "Attributes") Or (Session("OrganizationDatagridType") = "Attachments") Then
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

            ' The attribute controls are shown only for the Attributes grid type, and hidden for
            ' every other type.
            If Session("OrganizationDatagridType") = "Attributes" Then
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

            ' The attachment controls are shown only for the Attachments grid type, and hidden for
            ' every other type.
            If (Session("OrganizationDatagridType") = "Attachments") Then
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

        ' Runs on every request, so without a locked record the related-data tabs and panel
        ' buttons stay disabled even after postbacks.
        If IsNothing(Session("RecordLockOrganizationID")) = True Then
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
            DeleteCompany.Enabled = True
        End If

        'Do this when first accessed - clear datalist1
        If Not (Page.IsPostBack) And IsNothing(Session("OrganizationInitialLoad")) Then
            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "1=2")
            Session.Add("OrganizationInitialLoad", False)
        End If

        ' Defaults the grid type to "Clear" so BindData always receives a value.
        If IsNothing(Session("OrganizationDatagridType")) Then Session.Add("OrganizationDatagridType", "Clear")
        ' The saved page index must be applied before BindData, so the grid binds the page the
        ' user was on.
        If Not (IsNothing(Session("OrganizationPageIndex"))) Then DataGrid1.CurrentPageIndex = Session("OrganizationPageIndex")

        ' BindData receives the session's grid type, so the grid's content follows whichever panel
        ' was last chosen.
        BindData(Session("OrganizationDatagridType"))

        ' The highlight is applied after binding; SelectedItem is only available once the grid has
        ' rows for the saved index.
        If Not (IsNothing(Session("HighlightedOrganizationDatagridID"))) Then
            DataGrid1.SelectedIndex = Session("HighlightedOrganizationDatagridID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        ' A highlighted row enables saving in every panel. The delete and show actions are enabled
        ' only for the grid type currently displayed.
        If Not (IsNothing(Session("HighlightedOrganizationDatagridID"))) Then
            AddAttachment.Enabled = True
            SaveAttribute.Enabled = True
            SaveJournal.Enabled = True

            If Not (IsNothing(Session("OrganizationDatagridType"))) Then
                If Session("OrganizationDatagridType") = "Attachments" Then
                    ShowAttachment.Enabled = True
                    SaveToDisk.Enabled = True
                    DeleteAttachment.Enabled = True
                Else
                    ShowAttachment.Enabled = False
                    SaveToDisk.Enabled = False
                    DeleteAttachment.Enabled = False
                End If

                If Session("OrganizationDatagridType") = "Attributes" Then
                    DeleteAttribute.Enabled = True
                Else
                    DeleteAttribute.Enabled = False
                End If

                If Session("OrganizationDatagridType") = "JournalEntries" Then
                    DeleteJournalEntry.Enabled = True

                    ' In journal mode with a selected row, the save button becomes "Modify Journal
                    ' Entry". On first load, the entry's text is fetched by the ID held in
                    ' RecordLockOrganizationJournalEntryID.
                    SaveJournal.Text = Application.Item(Session("Language") & " Modify Journal Entry")
                    If Not (Page.IsPostBack) Then
                        Appt = CreateObject("EasyAccess.biz")
                        oRs = Appt.EAget("JournalEntry", "*", "JournalEntryID = " & Session("RecordLockOrganizationJournalEntryID"), 99999, "JournalEntryID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If Not (oRs.EOF) Then
                            If Not (IsDBNull(oRs.Fields("JournalEntry").Value)) Then JournalEntry.Text = oRs.Fields("JournalEntry").Value
                        End If
                        oRs.Close()
                        Appt = Nothing
                    End If
                Else
                    DeleteJournalEntry.Enabled = False
                End If
            Else   ' If Not (IsNothing(Session("OrganizationDatagridType"))) Then
                ShowAttachment.Enabled = False
                SaveToDisk.Enabled = False
                DeleteAttachment.Enabled = False
            End If
        End If

        ' Runs last on first load, so anything it sets is applied after the database values filled
        ' in above.
        If Not (Page.IsPostBack) Then RestoreDirtyData()

' Target of the error handler armed at the top. Jumping here ends the load without further steps.
L0:
    End Sub 'Page_Load

End Class
