' Prepares the business unit maintenance page on every request. It sends contacts and expired
' sessions away, then fills the lookup lists from a late-bound business object that returns ADO
' recordsets. When the session holds a business unit ID in RecordLockBusinessUnitID, it loads that
' record into the form, along with its company, site, organization, department and contact lists.
' BusinessUnitDatagridType in the session chooses which toolbar (journal entries, attributes or
' attachments) is shown and what BindData displays. The stored page index and highlighted row are
' applied around the BindData call. Order matters: each list is filled before a record value is
' selected in it, and the grid is bound before its row is highlighted.
Imports System.Data
Imports System.Drawing
Imports System.Data.SqlClient

Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Runs on every request, including postbacks; most loading is limited to the first request
    ''' with Page.IsPostBack checks or to lists that are still empty.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The error handler is installed only when the Tracing session value is "False"; with
        ' tracing on, a runtime error surfaces as a normal exception instead of jumping to
        ' Err_Handler.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ' Response.Redirect ends the current response, so contacts never reach the rest of this
        ' method.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            'Send contacts to the portal
            Response.Redirect(Session("ConsolePage"))
        End If
        'Put user code to initialize the page here
        ErrorMessage.Text = ""
        ' An LCID of 0 leaves the session culture unchanged; any other value sets the culture used
        ' for this request, which governs how the date fields assigned further down are formatted.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") = 0 Then
                'Do Nothing
            Else
                Session.LCID = Session("LCID")
            End If
        End If


        ' A missing LoggedIn value is treated as an expired session, and the login page is told so
        ' through the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        '20081115
        If Not Page.IsPostBack AndAlso Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString, "BusinessUnit.aspx") < 1 Then
            ' The referrer is stored only on a first load coming from another page; InStr returns
            ' 0 when the text is absent, so "< 1" means the referrer is not this page. A referrer
            ' of Search.aspx replaces LastPage, while BusinessUnit.aspx?id=3 keeps the earlier
            ' value.
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If


        'LoadToolTips as needed
        If Not Page.IsPostBack Then
            ' Tooltips are set only once, and WebControl keeps ToolTip in view state across
            ' postbacks.
            LoadToolTips()
        End If

        ' The same recordset variable and business object variable are reused for every query
        ' below; objBusiness is typed Object, so its methods are resolved at run time.
        Dim RST As New ADODB.Recordset
        Dim FLD As ADODB.Field
        Dim objBusiness As Object

        ' Each list is queried only while it is empty; items survive postbacks in view state, so
        ' later requests skip the database call. The blank first item is the "no selection"
        ' choice.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            objBusiness = CreateObject("EasyAccess.biz")

            ' Every business object call passes the same login type, login ID and session ID after
            ' its own arguments.
            RST = objBusiness.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The EOF test avoids MoveFirst on an empty recordset; with no rows, the list keeps
            ' only its blank item.
            If Not RST.EOF Then
                RST.MoveFirst()
                Do While Not RST.EOF
                    State.Items.Add(New ListItem(RST.Fields("State").Value))
                    RST.MoveNext()
                Loop
            End If

            ' The recordset is closed and the object reference dropped after each list, so every
            ' query uses a newly created business object.
            RST.Close()

            objBusiness = Nothing

        End If


        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            objBusiness = CreateObject("EasyAccess.biz")

            RST = objBusiness.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RST.EOF Then
                RST.MoveFirst()
                Do While Not RST.EOF
                    ' Items.Add with a string sets both text and value, which lets the FindByValue
                    ' lookup on the record's Status match the stored text.
                    Status.Items.Add(RST.Fields("CompanyStatus").Value)
                    RST.MoveNext()
                Loop
            End If

            RST.Close()

            objBusiness = Nothing


        End If

        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            objBusiness = CreateObject("EasyAccess.biz")

            ' Unlike the other list calls, this one first passes "BusinessUnit" to scope the SLA
            ' list.
            RST = objBusiness.getSLAShortList("BusinessUnit", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RST.EOF Then
                RST.MoveFirst()
                Do While Not RST.EOF
                    SLA.Items.Add(RST.Fields("SLAName").Value)
                    RST.MoveNext()
                Loop
            End If

            RST.Close()

            objBusiness = Nothing


        End If

        If Category.Items.Count < 1 Then
            Category.Items.Add(" ")
            objBusiness = CreateObject("EasyAccess.biz")

            RST = objBusiness.getCompanyCategoryList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RST.EOF Then
                RST.MoveFirst()
                Do While Not RST.EOF
                    Category.Items.Add(RST.Fields("CompanyCategory").Value)
                    RST.MoveNext()
                Loop
            End If

            RST.Close()

            objBusiness = Nothing


        End If

        If Connectivity.Items.Count < 1 Then
            Connectivity.Items.Add(" ")
            objBusiness = CreateObject("EasyAccess.biz")

            RST = objBusiness.getConnectivityList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RST.EOF Then
                RST.MoveFirst()
                Do While Not RST.EOF
                    Connectivity.Items.Add(RST.Fields("Connectivity").Value)
                    RST.MoveNext()
                Loop
            End If

            RST.Close()

            objBusiness = Nothing


        End If

        'Populate the drop down lists here
        If CompanyDropDown.Items.Count < 1 Then
            ' The company placeholder carries value 0 rather than an empty value; the "1=1"
            ' condition returns every company, sorted by name.
            CompanyDropDown.Items.Add(New ListItem("", 0))
            objBusiness = CreateObject("EasyAccess.biz")
            RST = objBusiness.EAget("Company", "CompanyID, " & "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                Do While Not RST.EOF
                    ' The company name is the visible text and the CompanyID is the item value.
                    CompanyDropDown.Items.Add(New ListItem(RST.Fields("CompanyName").Value, RST.Fields("CompanyID").Value))
                    RST.MoveNext()
                Loop

            End If
            RST.Close()
            objBusiness = Nothing
        End If

        ' Department, site, organization and contact lists start with only a blank item whose
        ' value is 0; their rows for a loaded business unit are appended further down.
        If DepartmentDropDown.Items.Count < 1 Then
            DepartmentDropDown.Items.Add(New ListItem(" ", 0))
        End If

        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New ListItem(" ", 0))
        End If


        If OrganizationDropDown.Items.Count < 1 Then
            OrganizationDropDown.Items.Add(New ListItem(" ", 0))
        End If

        If ContactDropDown.Items.Count < 1 Then
            ContactDropDown.Items.Add(New ListItem(" ", 0))
        End If


        'Check to see if the user is using another language
        'If so translate the ALT tags

        If Not Session("Language") = "English" And Not Page.IsPostBack Then
            ' Translation runs only on first load and only when the session language is not
            ' English.
            Translate()
        End If

        'Disable buttons if not recordlocked
        If Not Page.IsPostBack And IsNothing(Session("RecordLockBusinessUnitID")) Then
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
            SaveBusinessUnitAttribute.Visible = False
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

        'Populate the AttributesList
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()

            AttributesList.Items.Add(" ")

            'Using ADO get a list of predefined attributes
            objBusiness = CreateObject("EasyAccess.biz")
            ' Predefined attribute names for the Contact module are listed once each,
            ' alphabetically, with the name used as both text and value.
            RST = objBusiness.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                RST.MoveFirst()
                Do While Not RST.EOF
                    AttributesList.Items.Add(New ListItem(RST.Fields("AttributeName").Value, RST.Fields("AttributeName").Value))
                    RST.MoveNext()
                Loop

            End If
            RST.Close()
            objBusiness = Nothing
        End If

        ' ValuesList receives only an empty entry here.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If


        SetLoginView()

        Dim locker As Object
        ' locker holds the ID of the business unit being edited; when it is Nothing the page works
        ' in new-record mode.
        locker = Session("RecordLockBusinessUnitID")

        ' The record is read only on the first request, so on postbacks the controls keep what the
        ' user typed instead of being reloaded from the database.
        If Not locker Is Nothing And Not Page.IsPostBack Then

            objBusiness = CreateObject("EasyAccess.biz")

            ' The ID is concatenated into the condition, so a locker of 42 gives "BusinessUnitID =
            ' 42".
            RST = objBusiness.EAGet("BusinessUnit", "*", "BusinessUnitID = " & locker, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            If Not RST.EOF Then


                ' Each column is checked with IsDBNull because converting DBNull to a string
                ' throws. A null column leaves its control unchanged.
                If Not IsDBNull(RST.Fields("BusinessUnitName").Value) Then
                    Name.Text = RST.Fields("BusinessUnitName").Value
                    ' The heading prefix comes from the Application store under the key language
                    ' plus " Business Unit", for example "English Business Unit". The name is
                    ' HTML-encoded before it is placed in the label.
                    Label1.Text = Application.Item(Session("Language") & " Business Unit") & " " & Server.HtmlEncode(RST.Fields("BusinessUnitName").Value)
                    Session.Remove("OriginalBusinessUnitName")
                    Session.Add("OriginalBusinessUnitName", RST.Fields("BusinessUnitName").Value)
                End If

                If Not IsDBNull(RST.Fields("BusinessUnitID").Value) Then DBID.Text = RST.Fields("BusinessUnitID").Value

                If Not IsDBNull(RST.Fields("StreetAddress").Value) Then Address.Text = RST.Fields("StreetAddress").Value

                If Not IsDBNull(RST.Fields("City").Value) Then City.Text = RST.Fields("City").Value

                If Not IsDBNull(RST.Fields("StateProv").Value) Then
                    ' The blank item 0 is overwritten with the stored state and selected, rather
                    ' than searched for, so the saved state shows even if getStates did not return
                    ' it; that blank choice is replaced in the process.
                    State.Items(0).Text = RST.Fields("StateProv").Value
                    State.Items(0).Value = RST.Fields("StateProv").Value
                    State.SelectedIndex = 0
                End If

                If Not IsDBNull(RST.Fields("Country").Value) Then Country.Text = RST.Fields("Country").Value

                If Not IsDBNull(RST.Fields("PCode").Value) Then Zip.Text = RST.Fields("PCode").Value

                If Not IsDBNull(RST.Fields("WebSite").Value) Then Website.Text = RST.Fields("WebSite").Value

                If Not IsDBNull(RST.Fields("Phone").Value) Then Phone.Text = RST.Fields("Phone").Value

                If Not IsDBNull(RST.Fields("Fax").Value) Then Fax.Text = RST.Fields("Fax").Value

                If Not IsDBNull(RST.Fields("Status").Value) Then
                    ' FindByValue returns Nothing when the stored status is not in the list,
                    ' IndexOf then gives -1, and setting SelectedIndex to -1 clears the selection.
                    Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(RST.Fields("Status").Value))
                End If

                If Not IsDBNull(RST.Fields("Category").Value) Then
                    Category.SelectedIndex = Category.Items.IndexOf(Category.Items.FindByValue(RST.Fields("Category").Value))
                End If


                If Not IsDBNull(RST.Fields("Connectivity").Value) Then
                    Connectivity.SelectedIndex = Connectivity.Items.IndexOf(Connectivity.Items.FindByValue(RST.Fields("Connectivity").Value))
                End If

                If Not IsDBNull(RST.Fields("Vendor").Value) Then Vendor.Text = RST.Fields("Vendor").Value

                If Not IsDBNull(RST.Fields("Comments").Value) Then Comment.Text = RST.Fields("Comments").Value

                If Not IsDBNull(RST.Fields("SLAName").Value) Then SLA.SelectedIndex = SLA.Items.IndexOf(SLA.Items.FindByValue(RST.Fields("SLAName").Value))

                ' Dates are converted to text implicitly, using the culture set from Session LCID
                ' above.
                If Not IsDBNull(RST.Fields("StartDate").Value) Then StartDate.Text = RST.Fields("StartDate").Value

                If Not IsDBNull(RST.Fields("EndDate").Value) Then EndDate.Text = RST.Fields("EndDate").Value

                If Not IsDBNull(RST.Fields("ExpiryDate").Value) Then ExpiryDate.Text = RST.Fields("ExpiryDate").Value

                If Not IsDBNull(RST.Fields("RenewalDate").Value) Then RenewalDate.Text = RST.Fields("RenewalDate").Value

                ' This caption is overwritten with the localized "Modify" text once the related
                ' lists are loaded.
                SaveBusinessUnit.Text = "Modify Business Unit"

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

                DeleteBusinessUnit.Enabled = True

                ' A grid type of "Clear", or none yet, falls to the Else branch, which shows the
                ' journal controls exactly as "JournalEntries" does.
                If Session("BusinessUnitDatagridType") = "JournalEntries" Then
                    JournalEntry.Visible = True
                    SaveJournal.Visible = True
                    DeleteJournalEntry.Visible = True
                    DeleteJournalEntryYes.Visible = True
                    DeleteJournalEntryNo.Visible = True
                    JournalEntriesButton.Enabled = False
                    JournalEntry.Enabled = True
                ElseIf Session("BusinessUnitDatagridType") = "Attributes" Or Session("BusinessUnitDatagridType") = "Attachments" Then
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

                ' Load Attributes Lookup
                If Session("BusinessUnitDatagridType") = "Attributes" Then
                    SelectPreDefinedAttributeLabel.Visible = True
                    OrLabel.Visible = True
                    CreateNewAttributeLabel.Visible = True
                    AttributesList.Visible = True
                    ValuesList.Visible = True
                    AttributeValue.Visible = True
                    Attribute.Visible = True
                    SaveBusinessUnitAttribute.Visible = True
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
                    SaveBusinessUnitAttribute.Visible = False
                    ClearAttribute.Visible = False
                    DeleteAttribute.Visible = False
                    DeleteAttributeYes.Visible = False
                    DeleteAttributeNo.Visible = False
                    ValueLabel1.Visible = False
                    ValueLabel2.Visible = False
                    AttributesButton.Enabled = True
                End If

                ' Attachments Toolbar
                If Session("BusinessUnitDatagridType") = "Attachments" Then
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
            ' The recordset is closed whether or not a row was found.
            RST.Close()
            objBusiness = Nothing

            objBusiness = CreateObject("EasyAccess.biz")

            ' Item 0 of the company list, the placeholder added above, is replaced with the
            ' record's company and selected, using the same approach as the state list.
            RST = objBusiness.EAget("BusinessUnit", "CompanyID, " & "CompanyName", "BusinessUnitID = " & locker, 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                RST.MoveFirst()
                ' This guarantees an item 0 exists before it is overwritten.
                If CompanyDropDown.Items.Count = 0 Then
                    CompanyDropDown.Items.Add("")
                End If
                ' The company is set only when both name and ID are present; otherwise the
                ' placeholder stays selected.
                If Not IsDBNull(RST.Fields("CompanyName").Value) And Not IsDBNull(RST.Fields("CompanyID").Value) Then
                    CompanyDropDown.Items(0).Text = RST.Fields("CompanyName").Value
                    CompanyDropDown.Items(0).Value = RST.Fields("CompanyID").Value
                    CompanyDropDown.SelectedIndex = 0
                End If
            End If
            RST.Close()
            objBusiness = Nothing


            objBusiness = CreateObject("EasyAccess.biz")
            ' Sites belonging to this business unit are appended after the placeholder, sorted by
            ' name, and rows with a null name or ID are skipped. Because this block runs only on
            ' first load and items persist in view state, postbacks do not add duplicates.
            RST = objBusiness.EAget("Site", "SiteID, " & "SiteName", "BusinessUnitID = " & locker, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                Do While Not RST.EOF
                    If Not IsDBNull(RST.Fields("SiteName").Value) And Not IsDBNull(RST.Fields("SiteID").Value) Then
                        SiteDropDown.Items.Add(New ListItem(RST.Fields("SiteName").Value, RST.Fields("SiteID").Value))
                    End If
                    RST.MoveNext()
                Loop

            End If
            RST.Close()
            objBusiness = Nothing


            objBusiness = CreateObject("EasyAccess.biz")
            ' Organizations of this business unit are appended the same way, sorted by name.
            RST = objBusiness.EAget("Organization", "OrganizationID, " & "OrganizationName", "BusinessUnitID = " & locker, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                Do While Not RST.EOF
                    If Not IsDBNull(RST.Fields("OrganizationName").Value) And Not IsDBNull(RST.Fields("OrganizationID").Value) Then
                        OrganizationDropDown.Items.Add(New ListItem(RST.Fields("OrganizationName").Value, RST.Fields("OrganizationID").Value))
                    End If
                    RST.MoveNext()
                Loop

            End If
            RST.Close()
            objBusiness = Nothing



            objBusiness = CreateObject("EasyAccess.biz")
            ' Departments of this business unit are appended the same way.
            RST = objBusiness.EAget("Department", "DepartmentID, " & "DepartmentName", "BusinessUnitID = " & locker, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                Do While Not RST.EOF

                    If Not IsDBNull(RST.Fields("DepartmentName").Value) And Not IsDBNull(RST.Fields("DepartmentID").Value) Then
                        DepartmentDropDown.Items.Add(New ListItem(RST.Fields("DepartmentName").Value, RST.Fields("DepartmentID").Value))
                    End If

                    RST.MoveNext()
                Loop

            End If
            RST.Close()
            objBusiness = Nothing


            objBusiness = CreateObject("EasyAccess.biz")
            ' Contacts show as "First Last" and are ordered by last name, then first name. A row
            ' missing either name or the ID is left out.
            RST = objBusiness.EAget("Contact", "ContactID, " & "FirstName, LastName", "BusinessUnitID = " & locker, 99999, "LastName, FirstName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not RST.EOF Then
                Do While Not RST.EOF

                    If Not IsDBNull(RST.Fields("FirstName").Value) And Not IsDBNull(RST.Fields("LastName").Value) And Not IsDBNull(RST.Fields("ContactID").Value) Then

                        ContactDropDown.Items.Add(New ListItem(RST.Fields("FirstName").Value & " " & RST.Fields("LastName").Value, RST.Fields("ContactID").Value))

                    End If

                    RST.MoveNext()
                Loop

            End If
            RST.Close()
            objBusiness = Nothing

            ' The caption comes from the Application store under the language plus " Modify", for
            ' example "English Modify".
            SaveBusinessUnit.Text = Application.Item(Session("Language") & " Modify")
        End If

        ' This runs on every request. Without a loaded business unit, every related-data button is
        ' disabled whatever the blocks above set; with one, Delete is enabled.
        If IsNothing(Session("RecordLockBusinessUnitID")) Then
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
            DeleteBusinessUnit.Enabled = True
        End If

        'Populate the datagrid

        If Not Page.IsPostBack And IsNothing(Session("BusinessUnitInitialLoad")) Then
            ' On the first visit in a session, the search criteria "1=2" match no rows, so the
            ' grid starts empty. The BusinessUnitInitialLoad flag stops this reset on later first
            ' loads in the same session.
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Add("BusinessUnitSearchCriteria", "1=2")
            Session.Add("BusinessUnitInitialLoad", False)
        End If

        If IsNothing(Session("BusinessUnitDatagridType")) Then
            ' With no grid type stored yet, "Clear" is used, so BindData and the checks below
            ' always see a value.
            Session.Add("BusinessUnitDatagridType", "Clear")
        End If

        'Set the datagrid index if stored
        If Not IsNothing(Session("BusinessUnitPageIndex")) Then
            ' The stored page index is applied before binding so the grid reopens on the same
            ' page.
            DataGrid1.CurrentPageIndex = Session("BusinessUnitPageIndex")
        End If

        'Bind the Datagrid
        BindData(Session("BusinessUnitDatagridType"))

        'Set the datagrid selected row if stored
        If Not IsNothing(Session("HighlightedBusinessUnitDatagridID")) Then
            ' The highlight is applied after BindData because SelectedItem exists only once the
            ' grid has items. The stored value is a row index within the current page.
            DataGrid1.SelectedIndex = Session("HighlightedBusinessUnitDatagridID")
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        If Not IsNothing(Session("HighlightedBusinessUnitDatagridID")) Then
            ' With a highlighted row, the item-level actions are enabled; each delete button is
            ' enabled only for the grid type it belongs to.
            AddAttachment.Enabled = True
            SaveBusinessUnitAttribute.Enabled = True
            SaveJournal.Enabled = True
            If Not IsNothing(Session("BusinessUnitDatagridType")) Then
                If Session("BusinessUnitDatagridType") = "Attachments" Then
                    ShowAttachment.Enabled = True
                    SaveToDisk.Enabled = True
                    DeleteAttachment.Enabled = True
                Else
                    ShowAttachment.Enabled = False
                    SaveToDisk.Enabled = False
                    DeleteAttachment.Enabled = False
                End If
                If Session("BusinessUnitDatagridType") = "Attributes" Then
                    DeleteAttribute.Enabled = True
                Else
                    DeleteAttribute.Enabled = False
                End If
                If Session("BusinessUnitDatagridType") = "JournalEntries" Then
                    DeleteJournalEntry.Enabled = True
                    ' When a journal entry row is highlighted, the save button switches to modify
                    ' mode.
                    SaveJournal.Text = "Modify Journal Entry"

                    If Not Page.IsPostBack Then

                        objBusiness = CreateObject("EasyAccess.biz")

                        ' The entry to edit is looked up by RecordLockBusinessUnitJournalEntryID,
                        ' and its text is loaded only on first load so postbacks keep the user's
                        ' edits.
                        RST = objBusiness.EAget("JournalEntry", "*", "JournalEntryID = " & Session("RecordLockBusinessUnitJournalEntryID"), 99999, "JournalEntryID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If Not RST.EOF Then
                            If Not IsDBNull(RST.Fields("JournalEntry").Value) Then
                                JournalEntry.Text = RST.Fields("JournalEntry").Value
                            End If
                        End If
                        RST.Close()
                        objBusiness = Nothing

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

        If Not Page.IsPostBack Then
            ' This runs after the record load, so anything it writes to the controls takes
            ' precedence over the database values above.
            RestoreDirtyData()
        End If

        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
' On an error, the handler only removes the ErrorMessage session entry and returns, so the page
' renders with whatever was set before the failure.
Err_Handler:
        ''Bug 833 to fix users stuck in loop
        ''Will clear loop.aspx error from Session Variable
        Session.Remove("ErrorMessage")

    End Sub

End Class
