' Sets up the company maintenance page on each request, driven almost entirely by session keys. It
' turns away contact logins and expired sessions, then fills the lookup dropdowns from ADO
' recordsets returned by a late-bound business object. On the first request for a company whose ID
' is held in RecordLockCompanyID, it loads that record and the company's business units, sites,
' organizations, departments and contacts. It then shows or hides the journal entry, attribute and
' attachment panels according to CompanyDatagridType. Finally it binds the grid, restores the
' highlighted row and page index, and calls RestoreDirtyData last so that its values overlay
' anything loaded earlier.
Imports System.Web.Mail
Imports System
Imports Crystal_Functions
Imports ADODB
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing

Partial Public Class Company
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Errors are routed to the PageError label only when tracing is switched off in the
        ' session; with tracing on, errors surface normally so they can be seen while debugging.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' Contact logins (plain or LDAP) are sent to their console page, because this page is for
        ' the other login types only. Response.Redirect ends the current request, so nothing below
        ' runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ErrorMessage.Text = ""
        ' Applies the user's locale to the session only when one is stored and it is nonzero, so a
        ' zero value keeps the server default. The locale affects how culture-sensitive values
        ' such as the StartDate and EndDate texts are formatted.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' A missing LoggedIn key means the session expired or the user never logged in. The
        ' SessionTimeout=True flag tells the login page why the user arrived there.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Put user code to initialize the page here
        If Me.Page.IsPostBack = False AndAlso Not Request.UrlReferrer Is Nothing AndAlso InStr(Request.UrlReferrer.ToString, "Company.aspx") < 1 Then
            ' Records where the user came from, but only on a first request whose referrer is some
            ' other page. InStr returns 0 when "Company.aspx" is absent, so the test is < 1.
            ' Postbacks and self-referrals therefore keep the earlier LastPage value. The key is
            ' removed before it is added so that the new value replaces the old one.
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        If Me.Page.IsPostBack = False Then
            ' Tooltips are loaded only once, on the first request.
            LoadToolTips()
        End If
        ' When the user opened this page while holding an incident, a button back to that incident
        ' is shown. Its label is looked up in Application under the language name plus " Back to
        ' Incident", with the incident ID appended, e.g. "English Back to Incident" followed by "
        ' 1234".
        If IsNothing(Session("RecordLockIncidentID")) = False Then
            GoBackButton.Visible = True
            GoBackButton.Text = Application.Item(Session("Language") & " Back to Incident") & " " & Session("RecordLockIncidentID")
        End If
        'Let's populate the state dropdown
        Dim lobjRecordset As New Recordset
        Dim llngCounter
        llngCounter = 0

        ' Each lookup dropdown is queried only while it is empty, so on postbacks the items the
        ' list already holds are reused and the database is not hit again. Item 0 is a blank
        ' placeholder; when an existing company is loaded further down, that placeholder is
        ' overwritten with the stored value.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            Dim lobjStates As Object
            lobjStates = CreateObject("EasyAccess.biz")
            ' Every business-object call passes the login type, login ID and session ID, and gets
            ' back an ADO recordset that is walked from the first row until EOF.
            lobjRecordset = lobjStates.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If lobjRecordset.EOF = False Then
                lobjRecordset.MoveFirst()
                Do While Not lobjRecordset.EOF
                    State.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("State").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            ' The recordset is closed and the object reference dropped before the same recordset
            ' variable is reused for the next list.
            lobjRecordset.Close()
            lobjStates = Nothing
        End If

        'Let's populate the status dropdown
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Dim lobjStatus As Object
            lobjStatus = CreateObject("EasyAccess.biz")
            ' Status values are added as plain strings, so each item's text and value are the
            ' same. That is what later lets FindByValue match the stored Status value.
            lobjRecordset = lobjStatus.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If lobjRecordset.EOF = False Then
                lobjRecordset.MoveFirst()
                Do While Not lobjRecordset.EOF
                    Status.Items.Add(lobjRecordset("CompanyStatus").Value)
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lobjStatus = Nothing
        End If

        If ValuesList.Items.Count < 0 Then
            ValuesList.Items.Add("")
        End If

        'Let's populate the sla dropdown
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            Dim lobjSLA As Object
            lobjSLA = CreateObject("EasyAccess.biz")
            ' Unlike the other list calls, the SLA list is requested with the scope "Company" as
            ' its first argument.
            lobjRecordset = lobjSLA.getSLAShortList("Company", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If lobjRecordset.EOF = False Then
                lobjRecordset.MoveFirst()
                Do While Not lobjRecordset.EOF
                    SLA.Items.Add(lobjRecordset("SLAName").Value)
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lobjSLA = Nothing
        End If

        'Let's populate the category dropdown
        If Category.Items.Count < 1 Then
            Category.Items.Add(" ")
            Dim lobjCategory As Object
            lobjCategory = CreateObject("EasyAccess.biz")
            lobjRecordset = lobjCategory.getCompanyCategoryList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If lobjRecordset.EOF = False Then
                lobjRecordset.MoveFirst()
                Do While Not lobjRecordset.EOF
                    Category.Items.Add(lobjRecordset("CompanyCategory").Value)
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lobjCategory = Nothing
        End If

        'Let's populate the connectivity dropdown
        If Connectivity.Items.Count < 1 Then
            Connectivity.Items.Add(" ")
            Dim lobjConnectivity As Object
            lobjConnectivity = CreateObject("EasyAccess.biz")
            lobjRecordset = lobjConnectivity.getConnectivityList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If lobjRecordset.EOF = False Then
                lobjRecordset.MoveFirst()
                Do While Not lobjRecordset.EOF
                    Connectivity.Items.Add(lobjRecordset("Connectivity").Value)
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lobjConnectivity = Nothing
        End If

        'Let's populate the AttributesList dropdown with all the predefined attributes
        If AttributesList.Items.Count < 1 Then
            ' Clear is redundant after the empty check but harmless. The list holds the distinct
            ' attribute names defined for the 'Contact' module, sorted A to Z, with each name used
            ' as both the text and the value.
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            Dim objectObj
            objectObj = CreateObject("EasyAccess.biz")
            Dim lstrSQLString As String
            lstrSQLString = "Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC"
            lobjRecordset = objectObj.EASelect(lstrSQLString, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If lobjRecordset.EOF = False Then
                lobjRecordset.MoveFirst()
                Do While Not lobjRecordset.EOF
                    AttributesList.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("AttributeName").Value, lobjRecordset("AttributeName").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            objectObj = Nothing
        End If

        ' The organisational dropdowns get only a blank placeholder with value 0 here, so a
        ' selected value of 0 means nothing was chosen. Their real entries are added only when an
        ' existing company is loaded on a first request.
        If BusinessUnitDropdown.Items.Count < 1 Then
            BusinessUnitDropdown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        If DepartmentDropDown.Items.Count < 1 Then
            DepartmentDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        If OrganizationDropDown.Items.Count < 1 Then
            OrganizationDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        If ContactDropDown.Items.Count < 1 Then
            ContactDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        ' Translation runs once, on the first request, for any language other than English;
        ' translated texts then carry through postbacks on the controls.
        If Session("Language") <> "English" And Me.Page.IsPostBack = False Then
            Translate()
        End If
        ' No RecordLockCompanyID means a new company is being created. Journal entry input is
        ' shown straight away, while the attribute and attachment inputs stay hidden and their
        ' panel buttons disabled, because those items need a saved company to attach to.
        If Me.Page.IsPostBack = False And IsNothing(Session("RecordLockCompanyID")) = True Then
            'This is for Journal Entries.  We want to automatically have them
            'visible when creating a New Company.
            JournalEntry.Visible = True
            SaveJournal.Visible = True
            DeleteJournalEntry.Visible = True
            DeleteJournalEntryYes.Visible = True
            DeleteJournalEntryNo.Visible = True
            JournalEntriesButton.Enabled = False

            'This is for Attributes.  We want to automatically have them
            'hidden when creating a New Company.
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

            'This is for Attachments.  We want to automatically have them
            'hidden when creating a New Company.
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
        Dim lstrCompany As Object
        ' SetLoginView runs on every request, before any company data is loaded.
        SetLoginView()
        lstrCompany = Session("RecordLockCompanyID")
        ' CompanyRedirect is a one-shot flag: it is removed as soon as it is seen, so
        ' ClearDirtyData runs only once per setting. Because it runs before RestoreDirtyData at
        ' the end of this method, the clear takes effect first.
        If Session("CompanyRedirect") = "True" Then
            Session.Remove("CompanyRedirect")
            ClearDirtyData()
        End If

        ' The company and its related lists are read only on the first request; on postbacks the
        ' controls keep what the user has typed. The same record-lock ID drives every query below.
        If Not lstrCompany Is Nothing And Me.Page.IsPostBack = False Then
            Dim lclsCompany As Object
            lclsCompany = CreateObject("EasyAccess.biz")

            lobjRecordset = lclsCompany.EAget("Company", "*", "CompanyID = " & lstrCompany, 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If lobjRecordset.EOF = False Then
                ' Every column is checked for DBNull before it is copied, so an empty database
                ' column leaves the control at its default. Name gets the raw text, while Label1
                ' gets the HTML-encoded form because it renders as markup.
                If IsDBNull(lobjRecordset("CompanyName").Value) = False Then Name.Text = lobjRecordset("CompanyName").Value
                If IsDBNull(lobjRecordset("CompanyName").Value) = False Then Label1.Text = Server.HtmlEncode(lobjRecordset("CompanyName").Value)
                If IsDBNull(lobjRecordset("CompanyName").Value) = False Then
                    Session.Remove("OriginalCompanyName")
                    ' The name as loaded is kept in the session so that later code can compare it
                    ' with whatever the user types into Name.
                    Session.Add("OriginalCompanyName", lobjRecordset("CompanyName").Value)
                End If
                If IsDBNull(lobjRecordset("CompanyID").Value) = False Then DBID.Text = lobjRecordset("CompanyID").Value

                If IsDBNull(lobjRecordset("StreetAddress").Value) = False Then Address.Text = lobjRecordset("StreetAddress").Value
                If IsDBNull(lobjRecordset("City").Value) = False Then City.Text = lobjRecordset("City").Value
                If IsDBNull(lobjRecordset("StateProv").Value) = False Then
                    ' The stored state replaces the blank placeholder in slot 0 and is selected.
                    ' The same value may therefore appear twice: once at the top and once in its
                    ' normal place in the list. Category, Connectivity and SLA are handled the
                    ' same way.
                    State.Items(0).Text = lobjRecordset("StateProv").Value
                    State.Items(0).Value = lobjRecordset("StateProv").Value
                    State.SelectedIndex = 0
                End If
                If IsDBNull(lobjRecordset("Country").Value) = False Then Country.Text = lobjRecordset("Country").Value
                If IsDBNull(lobjRecordset("PCode").Value) = False Then Zip.Text = lobjRecordset("PCode").Value
                If IsDBNull(lobjRecordset("WebSite").Value) = False Then Website.Text = lobjRecordset("WebSite").Value
                If IsDBNull(lobjRecordset("Phone").Value) = False Then Phone.Text = lobjRecordset("Phone").Value
                If IsDBNull(lobjRecordset("Fax").Value) = False Then Fax.Text = lobjRecordset("Fax").Value
                'Set the status
                If IsDBNull(lobjRecordset("Status").Value) = False Then Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(lobjRecordset("Status").Value))
                If IsDBNull(lobjRecordset("Category").Value) = False Then
                    Category.Items(0).Text = lobjRecordset("Category").Value
                    Category.Items(0).Value = lobjRecordset("Category").Value
                    Category.SelectedIndex = 0
                End If
                If IsDBNull(lobjRecordset("Connectivity").Value) = False Then
                    Connectivity.Items(0).Text = lobjRecordset("Connectivity").Value
                    Connectivity.Items(0).Value = lobjRecordset("Connectivity").Value
                    Connectivity.SelectedIndex = 0
                End If
                If IsDBNull(lobjRecordset("Vendor").Value) = False Then Vendor.Text = lobjRecordset("Vendor").Value
                If IsDBNull(lobjRecordset("Comments").Value) = False Then Comment.Text = lobjRecordset("Comments").Value
                If IsDBNull(lobjRecordset("SLAName").Value) = False Then
                    SLA.Items(0).Text = lobjRecordset("SLAName").Value()
                    SLA.Items(0).Value = lobjRecordset("SLAName").Value()
                    SLA.SelectedIndex = 0
                End If
                If IsDBNull(lobjRecordset("StartDate").Value) = False Then StartDate.Text = lobjRecordset("StartDate").Value
                If IsDBNull(lobjRecordset("EndDate").Value) = False Then EndDate.Text = lobjRecordset("EndDate").Value
                If IsDBNull(lobjRecordset("ExpiryDate").Value) = False Then ExpiryDate.Text = lobjRecordset("ExpiryDate").Value
                If IsDBNull(lobjRecordset("RenewalDate").Value) = False Then RenewalDate.Text = lobjRecordset("RenewalDate").Value

                ' The save button's label comes from the Application translation table under the
                ' language name plus " Modify", marking that this save updates an existing
                ' company.
                SaveCompany.Text = Application.Item(Session("Language") & " Modify")
                'The below code enables the GridView buttons
                ShowOpenIncidents.Enabled = True

                ShowChangeRequests.Enabled = True

                ShowAssociations.Enabled = True

                ShowProjects.Enabled = True

                ShowAudit.Enabled = True

                ShowJournalEntries.Enabled = True

                ShowAttributes.Enabled = True

                ShowAssets.Enabled = True

                ShowAttachments.Enabled = True

                ShowCategorizations.Enabled = True

                SaveJournal.Enabled = True

                DeleteCompany.Enabled = True

                ' CompanyDatagridType remembers which grid the user last worked with, so returning
                ' to the page reopens the same panel. "JournalEntries", and any value other than
                ' "Attributes" or "Attachments" (including "Clear" or no value at all), shows the
                ' journal inputs.
                If Session("CompanyDatagridType") = "JournalEntries" Then
                    'If the user was working on a Journal Entry related item
                    'when they left the Company screen to go to a different screen
                    'we need to keep the Journal Entry related action fields
                    'available when they are returned to the Company screen.
                    JournalEntry.Visible = True
                    SaveJournal.Visible = True
                    DeleteJournalEntry.Visible = True
                    DeleteJournalEntryYes.Visible = True
                    DeleteJournalEntryNo.Visible = True
                    JournalEntriesButton.Enabled = False
                    JournalEntry.Enabled = True
                ElseIf Session("CompanyDatagridType") = "Attributes" Or Session("CompanyDatagridType") = "Attachments" Then
                    JournalEntry.Visible = False
                    SaveJournal.Visible = False
                    DeleteJournalEntry.Visible = False
                    DeleteJournalEntryYes.Visible = False
                    DeleteJournalEntryNo.Visible = False
                    JournalEntriesButton.Enabled = True
                Else
                    'When going to the Company screen with no other datagrid
                    'selected we show the Journal Entry action fields.
                    JournalEntry.Visible = True
                    SaveJournal.Visible = True
                    DeleteJournalEntry.Visible = True
                    DeleteJournalEntryYes.Visible = True
                    DeleteJournalEntryNo.Visible = True
                    JournalEntriesButton.Enabled = False
                    JournalEntry.Enabled = True
                End If
                ' Attribute inputs are shown only for "Attributes"; in every other case they are
                ' hidden and the button that opens them is enabled.
                If Session("CompanyDatagridType") = "Attributes" Then
                    'If the user was working on an Attribute related item
                    'when they left the Company screen to go to a different screen
                    'we need to keep the Attribute related action fields
                    'available when they are returned to the Company screen.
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
                    'When going to the Company screen with no information in the
                    'Attribute action fields we make sure they aren't visible.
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
                ' Attachment inputs follow the same rule, but only for "Attachments". At most one
                ' of the attribute and attachment panels is visible, and the journal panel is
                ' hidden whenever either of them is shown.
                If Session("CompanyDatagridType") = "Attachments" Then
                    'If the user was working on an Attachment related item
                    'when they left the Company screen to go to a different screen
                    'we need to keep the Attachment related action fields
                    'available when they are returned to the Company screen.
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
                    'When going to the Company screen with no information in the
                    'Attachments action fields we make sure they aren't visible.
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

            ' Close runs whether or not the company row was found. The related-list queries below
            ' also run in either case; they simply return no rows when nothing matches.
            lobjRecordset.Close()
            lclsCompany = Nothing

            lclsCompany = CreateObject("EasyAccess.biz")

            ' Each related list is filtered by the company ID and sorted by name. A row is added
            ' only when both its name and its ID are non-null; the ID becomes the item value so
            ' that the selection maps straight to a key.
            lobjRecordset = lclsCompany.EAget("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & lstrCompany, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If lobjRecordset.EOF = False Then
                Do While Not lobjRecordset.EOF
                    If IsDBNull(lobjRecordset("BusinessUnitName").Value) = False And IsDBNull(lobjRecordset("BusinessUnitID").Value) = False Then BusinessUnitDropdown.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("BusinessUnitName").Value, lobjRecordset("BusinessUnitID").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lclsCompany = Nothing

            lclsCompany = CreateObject("EasyAccess.biz")

            lobjRecordset = lclsCompany.EAget("Site", "SiteID, SiteName", "CompanyID = " & lstrCompany, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If lobjRecordset.EOF = False Then
                Do While Not lobjRecordset.EOF
                    If IsDBNull(lobjRecordset("SiteName").Value) = False And IsDBNull(lobjRecordset("SiteID").Value) = False Then SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("SiteName").Value, lobjRecordset("SiteID").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lclsCompany = Nothing

            lclsCompany = CreateObject("EasyAccess.biz")

            lobjRecordset = lclsCompany.EAget("Organization", "OrganizationID, OrganizationName", "CompanyID = " & lstrCompany, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If lobjRecordset.EOF = False Then
                Do While Not lobjRecordset.EOF
                    If IsDBNull(lobjRecordset("OrganizationName").Value) = False And IsDBNull(lobjRecordset("OrganizationID").Value) = False Then OrganizationDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("OrganizationName").Value, lobjRecordset("OrganizationID").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lclsCompany = Nothing

            lclsCompany = CreateObject("EasyAccess.biz")

            lobjRecordset = lclsCompany.EAget("Department", "DepartmentID, DepartmentName", "CompanyID = " & lstrCompany, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If lobjRecordset.EOF = False Then
                Do While Not lobjRecordset.EOF
                    If IsDBNull(lobjRecordset("DepartmentName").Value) = False And IsDBNull(lobjRecordset("DepartmentID").Value) = False Then DepartmentDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("DepartmentName").Value, lobjRecordset("DepartmentID").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lclsCompany = Nothing

            lclsCompany = CreateObject("EasyAccess.biz")

            ' Contacts are sorted by last name and then first name, and shown as "First Last". A
            ' contact missing either name part, or the ID, is skipped.
            lobjRecordset = lclsCompany.EAget("Contact", "ContactID, FirstName, LastName", "CompanyID = " & lstrCompany, 99999, "LastName, FirstName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If lobjRecordset.EOF = False Then
                Do While Not lobjRecordset.EOF
                    If IsDBNull(lobjRecordset("FirstName").Value) = False And IsDBNull(lobjRecordset("LastName").Value) = False And IsDBNull(lobjRecordset("ContactID").Value) = False Then ContactDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(lobjRecordset("FirstName").Value & " " & lobjRecordset("LastName").Value, lobjRecordset("ContactID").Value))
                    lobjRecordset.MoveNext()
                Loop
            End If
            lobjRecordset.Close()
            lclsCompany = Nothing
        End If
        ' This check runs on every request, postbacks included, and overrides the enabling done
        ' above. Without a locked company, none of the grid views or the journal, attachment and
        ' attribute actions can be used.
        If IsNothing(Session("RecordLockCompanyID")) = True Then
            ShowOpenIncidents.Enabled = False
            ShowChangeRequests.Enabled = False
            ShowProjects.Enabled = False
            ShowAudit.Enabled = False
            ShowJournalEntries.Enabled = False
            ShowAssociations.Enabled = False
            ShowAttributes.Enabled = False
            ShowAssets.Enabled = False
            ShowAttachments.Enabled = False
            ShowCategorizations.Enabled = False
            SaveJournal.Enabled = False
            JournalEntriesButton.Enabled = False
            Attachments.Enabled = False
            AttributesButton.Enabled = False
        Else
            DeleteCompany.Enabled = True
        End If
        ' The first time the page is opened in a session, the search criteria are set to "1=2".
        ' That condition is never true in SQL, so the grid starts empty until a real search
        ' replaces it. Only the presence of CompanyInitialLoad matters here, not its False value.
        If Me.Page.IsPostBack = False And IsNothing(Session("CompanyInitialLoad")) = True Then
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=2")
            Session.Add("CompanyInitialLoad", False)
        End If
        ' Defaults the grid type to "Clear" so that BindData always receives a value and later
        ' comparisons have a known state.
        If IsNothing(Session("CompanyDatagridType")) = True Then
            Session.Add("CompanyDatagridType", "Clear")
        End If

        If Not IsNothing(Session("CompanyPageIndex")) Then
            ' The saved page index is applied before binding so that BindData renders the page the
            ' user was last on.
            DataGrid1.CurrentPageIndex = Session("CompanyPageIndex")
        End If
        BindData(Session("CompanyDatagridType"))

        'Maintain Highlighted Record
        If Not IsNothing(Session("HighlightedCompanyDatagridID")) Then
            ' Row highlighting has to follow BindData, because SelectedItem depends on the rows
            ' just bound. The stored index must fall within the rows of the current page;
            ' otherwise SelectedItem is Nothing and setting its colours raises an error.
            DataGrid1.SelectedIndex = Session("HighlightedCompanyDatagridID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        'Set the Action buttons for a highlighted record
        If Not IsNothing(Session("HighlightedCompanyDatagridID")) Then
            ' With a grid row highlighted, the add and save actions become available, and the
            ' delete and view actions are enabled only for the grid type that is currently
            ' showing.
            AddAttachment.Enabled = True
            SaveAttribute.Enabled = True
            SaveJournal.Enabled = True
            If Not IsNothing(Session("CompanyDatagridType")) Then
                If Session("CompanyDatagridType") = "Attachments" Then
                    ShowAttachment.Enabled = True
                    SaveToDisk.Enabled = True
                    DeleteAttachment.Enabled = True
                Else
                    ShowAttachment.Enabled = False
                    SaveToDisk.Enabled = False
                    DeleteAttachment.Enabled = False
                End If

                If Session("CompanyDatagridType") = "Attributes" Then
                    DeleteAttribute.Enabled = True
                Else
                    DeleteAttribute.Enabled = False
                End If

                If Session("CompanyDatagridType") = "JournalEntries" Then
                    DeleteJournalEntry.Enabled = True
                    'For modifying journal entries
                    SaveJournal.Text = "Modify Journal Entry"
                    ' The highlighted entry's text is loaded only on the first request, using
                    ' RecordLockCompanyJournalEntryID. On postbacks it is not reloaded, so the
                    ' user's edits in the box are kept.
                    If Me.Page.IsPostBack = False Then
                        Dim objectObj
                        objectObj = CreateObject("EasyAccess.biz")
                        lobjRecordset = objectObj.EAget("JournalEntry", "*", "JournalEntryID = " & Session("RecordLockCompanyJournalEntryID"), 99999, "JournalEntryID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If lobjRecordset.EOF = False Then
                            If IsDBNull(lobjRecordset("JournalEntry").Value) = False Then JournalEntry.Text = lobjRecordset("JournalEntry").Value
                        End If
                        lobjRecordset.Close()
                        objectObj = Nothing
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

        'Maintain dirty data in controls
        If Me.Page.IsPostBack = False Then RestoreDirtyData()

' This label is the error target and is the last thing in the method, so an error anywhere, when
' tracing is off, skips all remaining steps. The page then renders in whatever state it had
' reached, and ErrorMessage stays empty because it was cleared at the start.
PageError:

    End Sub

End Class
