' Prepares the contact-editing form on each request and, when the session names a contact, loads
' that contact into it. It first checks login type and login state, sets the session culture and
' records the referring page. It then fills the state, language and company lists and the business
' unit, site, organization and department lists from a late-bound business component that returns
' ADODB recordsets. When Session("RecordLockContactID") is set on a first request, the contact's
' fields are copied into the controls, and each hierarchy list is rebuilt with the contact's own
' value first, followed by children of the selected parent. Session keys carry state between
' requests, including the grid type, page index, highlighted row and search criteria. The handler
' ends by binding the grid and, if a first request finds exactly one row, storing that row's ID
' and reloading the page in edit mode.
Imports System.Web.UI.WebControls

Partial Public Class Contact
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

    ''' <summary>
    ''' Runs on every request, both the first load and postbacks. Most list filling is guarded by
    ''' IsPostBack or by an Items.Count check, so lists restored from view state are not filled
    ''' twice. The steps depend on their order: the lists must exist before a loaded contact writes
    ''' into them, and paging must be restored before BindData.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Error trapping is turned on only when Session("Tracing") holds exactly "False". Once it
        ' is on, any runtime error jumps to the eh label at the end, and the rest of the load is
        ' skipped without a message. For any other value, errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo eh
        End If

        ' Users logged in as Contact or LDAP-Contact are sent to their console page before
        ' anything else runs. The single-argument Response.Redirect also ends the response.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))

        ' Clears any message that view state carried over from an earlier postback.
        ErrorMessage.Text = ""

        'Set LCID (LanguageID)
        If Not IsNothing(Session("LCID")) Then
            ' Setting Session.LCID changes the culture used to format dates and numbers for the
            ' rest of the session. A stored value of 0 is skipped.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If

        ' A missing LoggedIn key means no login in this session. This check runs after the
        ' login-type redirect above.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        ' LastPage is recorded only on a first request and only when the referrer is a different
        ' page. InStr returns 0 when "Contact.aspx" is absent, so the test fails for postbacks and
        ' for this page's own redirect at the end of the handler, which keeps the earlier
        ' LastPage.
        If Not Page.IsPostBack AndAlso Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString, "Contact.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' The LDAP contact-info control is shown only when the flag is exactly "Enabled". Nothing
        ' in this handler hides it again.
        If Session("ContactViaLDAP") = "Enabled" Then ContactInfoViaLDAP.Visible = True

        'CREATE TOOL TIPS
        If Not Page.IsPostBack Then LoadToolTips()

        ' Translation runs only on the first request. Postbacks keep the translated text through
        ' view state.
        If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()

        ' Declared as Object, so calls on the component are resolved late, at run time.
        Dim Comp As Object
        Dim rs As ADODB.Recordset
        Dim rs2 As ADODB.Recordset
        ' Declared as Object and used as a running index into the dropdown lists below.
        Dim i As Object

        ' Holds the department filter that is assembled from the selected ancestors when a contact
        ' is loaded.
        Dim p As String

        ' Present when the user came from an incident, in which case a link back to that incident
        ' is shown.
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            'Display GoBack hyperlink
            GoBack.Visible = True
            ' The link text is read from Application using a language-prefixed key. For example,
            ' "English" gives the key "English Back to Incident", and with incident 42 the text
            ' becomes "<that text> 42".
            GoBack.Text = Application(Session("Language") & " Back to Incident") & " " & Session("RecordLockIncidentID")
        End If

        ' Placeholders only; each is replaced by the recordset the component returns.
        rs = New ADODB.Recordset
        rs2 = New ADODB.Recordset

        'Initialize counter
        '=================================================================
        'START          POPULATE STATE DROP DOWN WITH DATA
        '=================================================================
        Dim rsState As ADODB.Recordset
        Dim state_index As Object
        state_index = 0
        ' Filled only while the list is empty, which is the first request, because on postbacks
        ' the items come from view state. The blank item at index 0 is also where a loaded
        ' contact's StateProv is written later.
        If State.Items.Count < 1 Then
            'Create Blank Row in dropdown
            State.Items.Add(" ")
            ' Each block creates its own component instance and releases it when done; no instance
            ' is shared between blocks.
            Comp = CreateObject("EasyAccess.biz")
            ' Like every component call in this handler, it passes the login type, login ID and
            ' session ID.
            rsState = CType(Comp.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset) 'open dataset
            ' MoveFirst is called only when the recordset has rows.
            If Not rsState.EOF Then rsState.MoveFirst()
            Do Until rsState.EOF
                'Create New Item
                State.Items.Add(New ListItem(rsState.Fields("State").Value))
                rsState.MoveNext()
            Loop
            ' Closing the recordset and clearing Comp releases both before the next block creates
            ' new ones.
            rsState.Close()
            Comp = Nothing
        End If
        '=================================================================
        'END
        '=================================================================
        '=================================================================
        'START  LOAD LANGUAGES
        '=================================================================
        If DefaultLanguage.Items.Count < 1 Then
            ' Fixed order: blank, English, Français, then Español only when the Spanish flag is
            ' set. These indexes matter to the SelectedIndex assignments.
            DefaultLanguage.Items.Add("")
            DefaultLanguage.Items.Add("English")
            DefaultLanguage.Items.Add("Français")
            ' Compared with the Boolean True, so the session value must convert to True for
            ' Español to be added.
            If Session("Spanish") = True Then
                DefaultLanguage.Items.Add("Español")
                ' Index 3 is Español. Without the Spanish flag, the blank item at index 0 stays
                ' selected.
                DefaultLanguage.SelectedIndex = 3
            End If
        End If
        '=================================================================
        'END    LOAD LANGUAGES
        '=================================================================
        '*****************************************************************
        'START POPULATE COMPANY DROP DOWN WITH DATA
        '****************************************************************
        If CompanyDropDown.Items.Count < 1 Then
            ' The blank company carries value 0, so "no company" reads as 0 in the numeric checks
            ' used when a contact is loaded.
            CompanyDropDown.Items.Add(New ListItem("", 0))
            Comp = CreateObject("EasyAccess.biz")
            ' The filter "1=1" selects every company, and the results are ordered by CompanyName.
            ' Each item shows the name and carries CompanyID as its value.
            rs = CType(Comp.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs.EOF Then
                Do While Not rs.EOF
                    CompanyDropDown.Items.Add(New ListItem(rs("CompanyName").Value, rs("CompanyID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Comp = Nothing
        End If
        '****************************************************************
        'END POPULATE COMPANY DROP DOWN WITH DATA
        '****************************************************************
        '******************************************************************************
        'START DEFAULT THE BUSINESSUNIT DROPDOWN BOX
        '****************************************************************
        If Not Page.IsPostBack Then
            ' Unlike the company list, this list is cleared and rebuilt on every first request,
            ' with the blank item at index 0 holding value 0.
            BusinessUnitDropdown.Items.Clear()
            BusinessUnitDropdown.Items.Add(" ")
            BusinessUnitDropdown.Items(0).Text = " "
            BusinessUnitDropdown.Items(0).Value = 0
            ' i follows the index of the most recently added item, so the Text and Value writes
            ' below hit that item. Rows with a null name are skipped without advancing i. For
            ' example, rows A, null, B put A at index 1 and B at index 2.
            i = 0
            Comp = CreateObject("EasyAccess.biz")
            ' Nothing is selected yet, so only business units without a company (CompanyID 0 or
            ' null) are offered.
            rs2 = CType(Comp.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs2.EOF Then
                rs2.MoveFirst()
                Do While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("BusinessUnitName").Value) Then
                        i = i + 1
                        ' Items.Add with a string sets both text and value to the name. The next
                        ' two lines then replace the value with the ID.
                        BusinessUnitDropdown.Items.Add(rs2.Fields("BusinessUnitName").Value)
                        BusinessUnitDropdown.Items(i).Text = rs2.Fields("BusinessUnitName").Value
                        BusinessUnitDropdown.Items(i).Value = rs2.Fields("BusinessUnitID").Value
                    End If
                    rs2.MoveNext()
                Loop
            End If
            rs2.Close()
            Comp = Nothing
        End If
        ' Ensures the list is never empty, even on a postback where it came back with no items.
        If BusinessUnitDropdown.Items.Count < 1 Then
            BusinessUnitDropdown.Items.Add(New ListItem(" ", 0))
        End If
        '****************************************************************
        'END DEFAULT THE BUSINESSUNIT DROPDOWN BOX
        '****************************************************************

        '******************************************************************************
        'START DEFAULT THE SITE DROPDOWN BOX TO NO COMPANY ASSOCIATED
        '****************************************************************
        If Not Page.IsPostBack Then
            ' The same rebuild as for business units, with the blank item at index 0 holding value
            ' 0.
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            i = 0
            Comp = CreateObject("EasyAccess.biz")
            ' Only sites with neither a business unit nor a company.
            rs2 = CType(Comp.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs2.EOF Then
                rs2.MoveFirst()
                Do While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("SiteName").Value) Then
                        ' i keeps the site items' indexes in step with the rows that were added,
                        ' skipping null names.
                        i = i + 1
                        SiteDropDown.Items.Add(rs2.Fields("SiteName").Value)
                        SiteDropDown.Items(i).Text = rs2.Fields("SiteName").Value
                        SiteDropDown.Items(i).Value = rs2.Fields("SiteID").Value
                    End If
                    rs2.MoveNext()
                Loop
            End If
            rs2.Close()
            Comp = Nothing
        End If
        ' Fallback so the site list always holds at least one item.
        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New ListItem(" ", 0))
        End If
        '****************************************************************
        'END DEFAULT THE SITE DROPDOWN BOX TO NO COMPANY ASSOCIATED
        '****************************************************************

        '******************************************************************************
        'START DEFAULT THE ORGANIZATION DROPDOWN BOX TO NO COMPANY ASSOCIATED
        '****************************************************************
        If Not Page.IsPostBack Then
            ' The same rebuild again, for organizations.
            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(" ")
            OrganizationDropDown.Items(0).Text = " "
            OrganizationDropDown.Items(0).Value = 0
            i = 0
            Comp = CreateObject("EasyAccess.biz")
            ' Only organizations with no site, business unit or company.
            rs2 = CType(Comp.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs2.EOF Then
                rs2.MoveFirst()
                Do While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("OrganizationName").Value) Then
                        i = i + 1
                        OrganizationDropDown.Items.Add(rs2.Fields("OrganizationName").Value)
                        OrganizationDropDown.Items(i).Text = rs2.Fields("OrganizationName").Value
                        OrganizationDropDown.Items(i).Value = rs2.Fields("OrganizationID").Value
                    End If
                    rs2.MoveNext()
                Loop
            End If
            rs2.Close()
            Comp = Nothing
        End If
        ' Fallback so the organization list always holds at least one item.
        If OrganizationDropDown.Items.Count < 1 Then
            OrganizationDropDown.Items.Add(New ListItem(" ", 0))
        End If
        '****************************************************************
        'END DEFAULT THE ORGANIZATION DROPDOWN BOX TO NO COMPANY ASSOCIATED
        '****************************************************************

        '******************************************************************************
        'START DEFAULT THE DEPARTMENT DROPDOWN BOX TO NO COMPANY ASSOCIATED
        '****************************************************************
        If Not Page.IsPostBack Then
            ' The same rebuild again, for departments.
            DepartmentDropDown.Items.Clear()
            DepartmentDropDown.Items.Add(" ")
            DepartmentDropDown.Items(0).Text = " "
            DepartmentDropDown.Items(0).Value = 0
            i = 0
            Comp = CreateObject("EasyAccess.biz")
            ' Only departments with none of the four parents: company, business unit, site and
            ' organization.
            rs2 = CType(Comp.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs2.EOF Then
                rs2.MoveFirst()
                Do While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("DepartmentName").Value) Then
                        i = i + 1
                        DepartmentDropDown.Items.Add(rs2.Fields("DepartmentName").Value)
                        DepartmentDropDown.Items(i).Text = rs2.Fields("DepartmentName").Value
                        DepartmentDropDown.Items(i).Value = rs2.Fields("DepartmentID").Value
                    End If
                    rs2.MoveNext()
                Loop
            End If
            rs2.Close()
            Comp = Nothing
        End If
        ' Fallback so the department list always holds at least one item.
        If DepartmentDropDown.Items.Count < 1 Then
            DepartmentDropDown.Items.Add(New ListItem(" ", 0))
        End If
        '****************************************************************
        'END DEFAULT THE DEPARTMENT DROPDOWN BOX TO NO COMPANY ASSOCIATED
        '****************************************************************

        '******************************************************************************
        'START CLEAR JOURNAL FIELDS
        '****************************************************************
        If Not Page.IsPostBack And IsNothing(Session("RecordLockContactID")) Then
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
        '****************************************************************
        'END  CLEAR JOURNAL FIELDS
        '****************************************************************

        '****************************************************************
        'START BIND ATTRIBUTELIST TO THE CONTACT MODULE, DISPLAY ONLY ONCE
        '****************************************************************
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            Comp = CreateObject("EasyAccess.biz")
            ' EASelect takes a complete SQL statement instead of separate table, column and filter
            ' arguments.
            rs = CType(Comp.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    ' The attribute name serves as both the text and the value.
                    AttributesList.Items.Add(New ListItem(rs("AttributeName").Value, rs("AttributeName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Comp = Nothing
        End If
        '****************************************************************
        'END BIND ATTRIBUTELIST TO THE CONTACT MODULE, DISPLAY ONLY ONCE
        '****************************************************************

        '****************************************************************
        'START BIND VALUELIST TO THE CONTACT MODULE, DISPLAY ONLY ONCE
        '****************************************************************
        If ValuesList.Items.Count < 1 Then
            ' At this point the values list holds only one empty entry.
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If
        '****************************************************************
        'END BIND VALUELIST TO THE CONTACT MODULE, DISPLAY ONLY ONCE
        '****************************************************************

        '****************************************************************
        'START LOAD CONTACT RECORD BASED UPON ITS LOADED FROM A REDIRECTION
        '****************************************************************
        SetLoginView()

        ' A one-time flag set before redirecting here. It is removed before ClearDirtyData runs,
        ' so the clearing happens only on the first load after that redirect.
        If Session("ContactRedirect") = "True" Then
            Session.Remove("ContactRedirect")
            Call ClearDirtyData()
        End If

        ' Declared without a type, so it is an Object that stays Nothing unless a contact ID is in
        ' the session.
        Dim recLock
        If Not IsNothing(Session("RecordLockContactID")) Then recLock = Session("RecordLockContactID")
        ' The contact is read only on a first request. On postbacks the controls keep their values
        ' through view state.
        If recLock IsNot Nothing And Not Page.IsPostBack Then
            Comp = CreateObject("EasyAccess.biz")
            ' Single quotes in the ID are doubled before it is appended to the filter. rs stays
            ' open through the rebuilds below, because each hierarchy list reads its own name and
            ' ID columns from it; it is closed after the department block.
            rs = CType(Comp.EAGet("Contact", "*", "Contact_ID = " & Replace(recLock, "'", "''"), 9999, "LastName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs.EOF Then
                ' Each field is copied only when it is not DBNull, because converting DBNull to a
                ' String raises an error in VB.
                If Not IsDBNull(rs.Fields("FirstName").Value) Then FirstName.Text = rs.Fields("FirstName").Value
                If Not IsDBNull(rs.Fields("LastName").Value) Then LastName.Text = rs.Fields("LastName").Value
                If Not IsDBNull(rs.Fields("Phone").Value) Then Phone.Text = rs.Fields("Phone").Value
                If Not IsDBNull(rs.Fields("Comments").Value) Then Notes.Text = rs.Fields("Comments").Value
                If Not IsDBNull(rs.Fields("StreetAddress").Value) Then Address.Text = rs.Fields("StreetAddress").Value
                ' The stored language is shown by overwriting the text of item 0 and selecting it,
                ' not by matching one of the listed languages. If Español had been preselected at
                ' index 3, the selection moves back to index 0, which now shows the stored name.
                If Not IsDBNull(rs.Fields("SLAName").Value) Then
                    If DefaultLanguage.Items.Count < 1 Then
                        DefaultLanguage.Items.Add("")
                    End If
                    DefaultLanguage.SelectedIndex = 0
                    DefaultLanguage.SelectedItem.Text = rs.Fields("SLAName").Value
                End If
                If Not IsDBNull(rs.Fields("City").Value) Then City.Text = rs.Fields("City").Value
                If Not IsDBNull(rs.Fields("StateProv").Value) Then
                    ' The same approach as for language: the blank item at index 0 takes the
                    ' stored StateProv as both its text and its value, and becomes the selection.
                    State.Items(0).Text = rs.Fields("StateProv").Value
                    State.Items(0).Value = rs.Fields("StateProv").Value
                    State.SelectedIndex = 0
                End If
                If Not IsDBNull(rs.Fields("PCode").Value) Then ZIP.Text = rs.Fields("PCode").Value
                If Not IsDBNull(rs.Fields("ContactID").Value) Then
                    ContactID.Text = rs.Fields("ContactID").Value
                    ' The header reads, for example, "<English Contact text> C100" for ContactID
                    ' C100 when the language is English.
                    Label2.Text = Application(Session("Language") & " Contact") & " " & rs.Fields("ContactID").Value
                    Session.Remove("OriginalContactID")
                    ' The loaded ContactID is kept in the session as OriginalContactID, replacing
                    ' any earlier value.
                    Session.Add("OriginalContactID", rs.Fields("ContactID").Value)
                End If
                If Not IsDBNull(rs.Fields("Fax").Value) Then Fax.Text = rs.Fields("Fax").Value
                If Not IsDBNull(rs.Fields("Country").Value) Then Country.Text = rs.Fields("Country").Value
                If Not IsDBNull(rs.Fields("Pager").Value) Then Pager.Text = rs.Fields("Pager").Value
                If Not IsDBNull(rs.Fields("Email").Value) Then Email.Text = rs.Fields("Email").Value
                If Not IsDBNull(rs.Fields("Workstation").Value) Then Workstation.Text = rs.Fields("Workstation").Value
                If Not IsDBNull(rs.Fields("Title").Value) Then Title.Text = rs.Fields("Title").Value
                If Not IsDBNull(rs.Fields("StartDate").Value) Then StartDate.Text = rs.Fields("StartDate").Value
                If Not IsDBNull(rs.Fields("EndDate").Value) Then EndDate.Text = rs.Fields("EndDate").Value
                If Not IsDBNull(rs.Fields("ExpiryDate").Value) Then ExpiryDate.Text = rs.Fields("ExpiryDate").Value
                If Not IsDBNull(rs.Fields("RenewalDate").Value) Then RenewalDate.Text = rs.Fields("RenewalDate").Value
                ' The stored password is not put into the page. The rendered value attribute holds
                ' the marker "NotChanged" instead.
                Password.Attributes("value") = "NotChanged"
                If Not IsDBNull(rs.Fields("Role").Value) Then Role.Text = rs.Fields("Role").Value
                ' DBID receives contact_ID, the key used in the query above, which is separate
                ' from the ContactID column.
                If Not IsDBNull(rs.Fields("contact_ID").Value) Then DBID.Text = rs.Fields("contact_ID").Value
            End If

            ' The contact's own company goes first, then the blank entry with value 0, then every
            ' company. Because no selection is set, the first item is the one selected, so a
            ' contact with a company shows it, and one without shows the blank.
            CompanyDropDown.Items.Clear()
            If Not rs.EOF AndAlso (Not IsDBNull(rs.Fields("CompanyName").Value) And Not IsDBNull(rs.Fields("CompanyID").Value)) Then CompanyDropDown.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))

            CompanyDropDown.Items.Add(New ListItem("", 0))

            Dim rs5 As ADODB.Recordset
            Dim Comp3 As Object
            Comp3 = CreateObject("EasyAccess.biz")
            ' The same query as the earlier company block, but run every time a contact is loaded,
            ' because the list was cleared above.
            rs5 = CType(Comp3.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not rs5.EOF Then
                Do While Not rs5.EOF
                    CompanyDropDown.Items.Add(New ListItem(rs5("CompanyName").Value, rs5("CompanyID").Value))
                    rs5.MoveNext()
                Loop
            End If
            rs5.Close()
            Comp3 = Nothing

            '*****************************************************************************************
            'POPULATE INITIALLY WITH BUSINESSUNIT LOADED
            '*****************************************************************************************
            BusinessUnitDropdown.Items.Clear()
            ' As with company, the contact's own business unit goes first, so it is the default
            ' selection, and the blank item follows.
            If Not rs.EOF AndAlso (Not IsDBNull(rs.Fields("BusinessUnitName").Value) And Not IsDBNull(rs.Fields("BusinessUnitID").Value)) Then BusinessUnitDropdown.Items.Add(New ListItem(rs.Fields("BusinessUnitName").Value, rs.Fields("BusinessUnitID").Value))
            BusinessUnitDropdown.Items.Add(New ListItem("", 0))

            ' Child business units are fetched only when the selected company's value is numeric
            ' and not 0, which rules out the blank entry.
            If Not IsNothing(CompanyDropDown.SelectedItem) Then
                If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                    If CompanyDropDown.SelectedItem.Value <> 0 Then
                        Comp = CreateObject("EasyAccess.biz")
                        ' The trimmed company ID selects every business unit under that company.
                        ' Rows with a null name or ID are skipped.
                        rs2 = CType(Comp.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If Not IsDBNull(rs2.Fields("BusinessUnitName").Value) And Not IsDBNull(rs2.Fields("BusinessUnitID").Value) Then BusinessUnitDropdown.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitID").Value))
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        Comp = Nothing
                    End If
                End If
            End If

            'Populate Business Units without a company
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                'populate dropdownlist
                Comp = CreateObject("EasyAccess.biz")
                ' When no company is selected, business units without a company are appended
                ' instead.
                rs2 = CType(Comp.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                If Not rs2.EOF Then
                    Do While Not rs2.EOF
                        If Not IsDBNull(rs2.Fields("BusinessUnitName").Value) And Not IsDBNull(rs2.Fields("BusinessUnitID").Value) Then BusinessUnitDropdown.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitID").Value))
                        rs2.MoveNext()
                    Loop
                End If
                rs2.Close()
                Comp = Nothing
            End If
            '*****************************************************************************************
            'END POPULATE INITIALLY WITH BUSINESSUNIT LOADED
            '*****************************************************************************************

            '*****************************************************************************************
            'POPULATE INITIALLY WITH SITE LOADED
            '*****************************************************************************************
            SiteDropDown.Items.Clear()
            ' The contact's own site goes first, so it is selected, and the blank item follows.
            If Not rs.EOF AndAlso (Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value)) Then SiteDropDown.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteID").Value))
            SiteDropDown.Items.Add(New ListItem("", 0))
            'Populate Sites from parent
            If Not IsNothing(BusinessUnitDropdown.SelectedItem) Then

                ' Here the blank is detected by empty text rather than by value 0. A selected
                ' business unit adds its sites.
                If IsNumeric(BusinessUnitDropdown.SelectedItem.Value) Then
                    If Trim(BusinessUnitDropdown.SelectedItem.Text) <> "" Then
                        Comp = CreateObject("EasyAccess.biz")
                        ' The filter uses the selected unit's trimmed ID.
                        rs2 = CType(Comp.EAGet("Site", "SiteID, SiteName", "BusinessUnitID = " & Trim(BusinessUnitDropdown.SelectedItem.Value), 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If Not IsDBNull(rs2.Fields("SiteName").Value) And Not IsDBNull(rs2.Fields("SiteID").Value) Then SiteDropDown.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteID").Value))
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        Comp = Nothing
                    End If
                End If
            End If

            If Not IsNothing(CompanyDropDown.SelectedItem) Then
                If IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                    If Trim(CompanyDropDown.SelectedItem.Text) <> "" Then
                        Comp = CreateObject("EasyAccess.biz")
                        ' When a company is selected, sites attached directly to it but to no
                        ' business unit are also appended.
                        rs2 = CType(Comp.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CompanyDropDown.SelectedItem.Value & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If Not IsDBNull(rs2.Fields("SiteName").Value) And Not IsDBNull(rs2.Fields("SiteID").Value) Then SiteDropDown.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteID").Value))
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        Comp = Nothing
                    End If
                End If
            End If

            'populate dropdownlist
            If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropdown.SelectedItem.Text) = "" Then
                Comp = CreateObject("EasyAccess.biz")
                ' Only when both company and business unit are blank are the sites without either
                ' parent appended.
                rs2 = CType(Comp.EAGet("Site", "SiteID, SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                If Not rs2.EOF Then
                    Do While Not rs2.EOF
                        If Not IsDBNull(rs2.Fields("SiteName").Value) And Not IsDBNull(rs2.Fields("SiteID").Value) Then SiteDropDown.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteID").Value))
                        rs2.MoveNext()
                    Loop
                End If
                rs2.Close()
                Comp = Nothing
            End If
            '*****************************************************************************************
            'END POPULATE INITIALLY WITH SITE LOADED
            '*****************************************************************************************

            '*****************************************************************************************
            'POPULATE INITIALLY WITH ORGANIZATION LOADED
            '*****************************************************************************************
            OrganizationDropDown.Items.Clear()
            ' The contact's own organization goes first, and the blank item follows.
            If Not rs.EOF AndAlso (Not IsDBNull(rs.Fields("OrganizationName").Value) And Not IsDBNull(rs.Fields("OrganizationID").Value)) Then OrganizationDropDown.Items.Add(New ListItem(rs.Fields("OrganizationName").Value, rs.Fields("OrganizationID").Value))
            OrganizationDropDown.Items.Add(New ListItem("", 0))
            'Populate Organizations from parent
            If Not IsNothing(SiteDropDown.SelectedItem) Then
                ' A selected site adds the organizations under it.
                If IsNumeric(SiteDropDown.SelectedItem.Value) Then
                    If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                        Comp = CreateObject("EasyAccess.biz")
                        rs2 = CType(Comp.EAGet("Organization", "OrganizationID, OrganizationName", "SiteID = " & Trim(SiteDropDown.SelectedItem.Value), 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If Not IsDBNull(rs2.Fields("OrganizationName").Value) And Not IsDBNull(rs2.Fields("OrganizationID").Value) Then OrganizationDropDown.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationID").Value))
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        Comp = Nothing
                    End If
                End If
            End If

            'populate dropdownlist
            If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropdown.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" Then
                Comp = CreateObject("EasyAccess.biz")
                ' Only when company, business unit and site are all blank are the organizations
                ' without any of those parents appended.
                rs2 = CType(Comp.EAGet("Organization", "OrganizationID, OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                If Not rs2.EOF Then
                    Do While Not rs2.EOF
                        If Not IsDBNull(rs2.Fields("OrganizationName").Value) And Not IsDBNull(rs2.Fields("OrganizationID").Value) Then OrganizationDropDown.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationID").Value))
                        rs2.MoveNext()
                    Loop
                End If
                rs2.Close()
                Comp = Nothing
            End If
            '*****************************************************************************************
            'END POPULATE INITIALLY WITH ORGANIZATION LOADED
            '*****************************************************************************************

            '*****************************************************************************************
            'START POPULATE INITIALLY WITH DEPARTMENT LOADED
            '*****************************************************************************************
            DepartmentDropDown.Items.Clear()
            ' The contact's own department goes first, and the blank item follows.
            If Not rs.EOF AndAlso (Not IsDBNull(rs.Fields("DepartmentName").Value) And Not IsDBNull(rs.Fields("DepartmentID").Value)) Then DepartmentDropDown.Items.Add(New ListItem(rs.Fields("DepartmentName").Value, rs.Fields("DepartmentID").Value))
            DepartmentDropDown.Items.Add(New ListItem("", 0))

            'Populate Departments from parent
            If Not IsNothing(OrganizationDropDown.SelectedItem) Then
                ' A selected organization adds the departments under it, by OrganizationID.
                If IsNumeric(OrganizationDropDown.SelectedItem.Value) Then
                    If Trim(OrganizationDropDown.SelectedItem.Text) <> "" Then
                        Comp = CreateObject("EasyAccess.biz")
                        rs2 = CType(Comp.EAGet("Department", "DepartmentID, DepartmentName", "OrganizationID = " & Trim(OrganizationDropDown.SelectedItem.Value), 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                        If Not rs2.EOF Then
                            Do While Not rs2.EOF
                                If Not IsDBNull(rs2.Fields("DepartmentName").Value) And Not IsDBNull(rs2.Fields("DepartmentID").Value) Then DepartmentDropDown.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentID").Value))
                                rs2.MoveNext()
                            Loop
                        End If
                        rs2.Close()
                        Comp = Nothing
                    End If
                End If
            End If
            'Populate Department from Parent
            If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                ' p filters by ancestor names, not IDs, with quotes doubled. For example, company
                ' A'B, a blank business unit and site S give: CompanyName = 'A''B' and
                ' (BusinessUnitID = 0 or BusinessUnitID is Null) and SiteName = 'S'.
                p = " (CompanyID = 0 or CompanyID is Null) "
            Else
                p = " CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnitDropdown.SelectedItem.Text) = "" Then
                p = p & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            Else
                p = p & " and BusinessUnitName = '" & Replace(BusinessUnitDropdown.SelectedItem.Text, "'", "''") & "'"
            End If

            ' A blank site adds no condition, so departments at any site match. The organization
            ' never adds a condition to p.
            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                p = p & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
            End If

            Dim DepartmentRS As ADODB.Recordset
            Comp = CreateObject("EasyAccess.biz")
            ' These results are appended after the departments found through the organization.
            DepartmentRS = CType(Comp.EAGet("Department", "DepartmentID, DepartmentName", p, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
            If Not DepartmentRS.EOF Then
                DepartmentRS.MoveFirst()
                Do While Not DepartmentRS.EOF
                    If Not IsDBNull(DepartmentRS.Fields("DepartmentName").Value) Then DepartmentDropDown.Items.Add(New ListItem(DepartmentRS.Fields("DepartmentName").Value, DepartmentRS.Fields("DepartmentID").Value))
                    DepartmentRS.MoveNext()
                Loop
            End If
            DepartmentRS.Close()
            Comp = Nothing

            ' Only when company, business unit, site and organization are all blank are the
            ' departments without any parent appended as well.
            If Trim(CompanyDropDown.SelectedItem.Text) = "" And Trim(BusinessUnitDropdown.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" And Trim(OrganizationDropDown.SelectedItem.Text) = "" Then
                'populate dropdownlist
                Comp = CreateObject("EasyAccess.biz")
                DepartmentRS = CType(Comp.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                If Not DepartmentRS.EOF Then
                    Do While Not DepartmentRS.EOF
                        If Not IsDBNull(DepartmentRS.Fields("DepartmentName").Value) And Not IsDBNull(DepartmentRS.Fields("DepartmentID").Value) Then DepartmentDropDown.Items.Add(New ListItem(DepartmentRS.Fields("DepartmentName").Value, DepartmentRS.Fields("DepartmentID").Value))
                        DepartmentRS.MoveNext()
                    Loop
                End If
                DepartmentRS.Close()
                Comp = Nothing
            End If
            '*****************************************************************************************
            'END POPULATE INITIALLY WITH DEPARTMENT LOADED
            '*****************************************************************************************

            rs.Close()
            ' Releases the component reference used by the department queries.
            Comp = Nothing

            ' The save button label comes from Application by language key, for example "English
            ' Modify".
            SaveContactButton.Text = Application(Session("Language") & " Modify")
            ' A loaded record enables the related-data views, the delete button and journal
            ' saving.
            SelectContact.Enabled = True
            ShowOpenIncidents.Enabled = True
            ShowChangeRequests.Enabled = True
            ShowProjects.Enabled = True
            ShowAudit.Enabled = True
            ShowJournalEntries.Enabled = True
            ShowAttributes.Enabled = True
            ShowAssets.Enabled = True
            ShowAttachments.Enabled = True
            SaveJournal.Enabled = True
            ShowAssociations.Enabled = True
            DeleteContactButton.Enabled = True

            ' JournalEntries and every other value, including "Clear" and an unset key, give the
            ' same journal layout. Only Attributes and Attachments hide the journal controls and
            ' enable the button that switches back to them.
            If Session("ContactDatagridType") = "JournalEntries" Then
                JournalEntry.Visible = True
                SaveJournal.Visible = True
                DeleteJournalEntry.Visible = True
                DeleteJournalEntryYes.Visible = True
                DeleteJournalEntryNo.Visible = True
                JournalEntriesButton.Enabled = False
                JournalEntry.Enabled = True
            ElseIf Session("ContactDatagridType") = "Attributes" Or Session("ContactDatagridType") = "Attachments" Then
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

            ' Attribute editing controls are visible only for the Attributes grid. Its switch
            ' button is disabled while that panel is showing.
            If Session("ContactDatagridType") = "Attributes" Then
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

            ' Attachment controls are visible only for the Attachments grid. Its switch button is
            ' disabled while that panel is showing.
            If Session("ContactDatagridType") = "Attachments" Then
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
            If IsNothing(Session("RecordLockContactID")) Then
                ShowOpenIncidents.Enabled = False
                ShowChangeRequests.Enabled = False
                ShowProjects.Enabled = False
                ShowAudit.Enabled = False
                ShowJournalEntries.Enabled = False
                ShowAttributes.Enabled = False
                ShowAssets.Enabled = False
                ShowAttachments.Enabled = False
                SaveJournal.Enabled = False
                ShowAssociations.Enabled = False
                JournalEntriesButton.Enabled = False
                Attachments.Enabled = False
                AttributesButton.Enabled = False
            Else
                DeleteContactButton.Enabled = True
            End If
        End If
        '******************************************************************************
        'END
        '****************************************************************

        If Not Page.IsPostBack Then RestoreDirtyData()

        ' Runs on every request after RestoreDirtyData. Whenever no contact is loaded, this turns
        ' off the related-record buttons, whatever view state or the restore had left enabled.
        If IsNothing(Session("RecordLockContactID")) Then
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
            DeleteContactButton.Enabled = True
        End If

        ' Set to False only once per session, on a first request, while the key is still absent.
        If Not Page.IsPostBack And IsNothing(Session("ContactInitialLoad")) Then
            Session.Add("ContactInitialLoad", False)
        End If

        'SEARCH OPTION
        If IsNothing(Session("ContactSearchCriteria")) Then
            ' The default criterion "1=2" matches no rows, so the grid starts empty until a search
            ' stores real criteria.
            Session.Remove("ContactSearchCriteria")
            Session.Add("ContactSearchCriteria", "1=2")
        End If

        If IsNothing(Session("ContactDatagridType")) Then
            ' The default grid type "Clear" gives the journal layout described above.
            Session.Add("ContactDatagridType", "Clear")
        End If

        If Not IsNothing(Session("ContactPageIndex")) Then
            ' The page index must be restored before BindData, so the grid binds the page the user
            ' was on.
            DataGrid1.CurrentPageIndex = Session("ContactPageIndex")
        End If

        ' The grid's contents depend on the stored grid type.
        BindData(Session("ContactDatagridType"))

        If Not IsNothing(Session("HighlightedContactDatagridID")) Then
            ' Applied after binding, because the grid rows exist only once BindData has run. The
            ' stored index must fall within the rows of the bound page.
            DataGrid1.SelectedIndex = Session("HighlightedContactDatagridID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

        ' A highlighted row enables the save buttons. The delete, view and save-to-disk buttons
        ' are then enabled only for the grid type they belong to.
        If Not IsNothing(Session("HighlightedContactDatagridID")) Then
            AddAttachment.Enabled = True
            SaveAttribute.Enabled = True
            SaveJournal.Enabled = True
            If Not IsNothing(Session("ContactDatagridType")) Then
                If Session("ContactDatagridType") = "Attachments" Then
                    ShowAttachment.Enabled = True
                    SaveToDisk.Enabled = True
                    DeleteAttachment.Enabled = True
                Else
                    ShowAttachment.Enabled = False
                    SaveToDisk.Enabled = False
                    DeleteAttachment.Enabled = False
                End If
                If Session("ContactDatagridType") = "Attributes" Then
                    DeleteAttribute.Enabled = True
                Else
                    DeleteAttribute.Enabled = False
                End If
                If Session("ContactDatagridType") = "JournalEntries" Then
                    DeleteJournalEntry.Enabled = True
                    ' This label is a fixed English string and does not go through the Application
                    ' language lookup.
                    SaveJournal.Text = "Modify Journal Entry"
                    If Not Page.IsPostBack Then
                        Comp = CreateObject("EasyAccess.biz")
                        ' On a first request, the highlighted journal entry is looked up by
                        ' Session("RecordLockContactJournalEntryID") and its text is put in the
                        ' editor.
                        rs = CType(Comp.EAget("JournalEntry", "*", "JournalEntryID = " & Session("RecordLockContactJournalEntryID"), 99999, "JournalEntryID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)
                        If Not rs.EOF Then
                            If Not IsDBNull(rs.Fields("JournalEntry").Value) Then JournalEntry.Text = rs.Fields("JournalEntry").Value
                        End If
                        rs.Close()
                        Comp = Nothing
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

        ' When a first request with no contact loaded yields exactly one grid row, the first cell
        ' of that row is taken as the contact ID.
        If DataGrid1.Items.Count = 1 And IsNothing(Session("RecordLockContactID")) And Not Page.IsPostBack Then
            Session.Add("RecordLockContactID", DataGrid1.Items(0).Cells(0).Text)
            ' The reload then goes through the record-loading block. Because the referrer check
            ' ignores Contact.aspx, the earlier LastPage is kept.
            Response.Redirect("Contact.aspx")
        End If

' Reached either when the handler finishes or, with trapping on, after any runtime error.
eh:
    End Sub


End Class
