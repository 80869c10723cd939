' Loads and fills a page for viewing and editing one site record, with every lookup and record
' query going through late-bound calls to the "EasyAccess.biz" COM object, which return ADODB
' recordsets. Lookup dropdowns are filled only while they are empty, so a postback that brings its
' items back skips those queries. On first load, when Session("RecordLockSiteID") is set, the site
' row fills the form, and the related company, business unit, organization, department and contact
' lists are built around it. Session("SiteDatagridType") then decides which journal, attribute or
' attachment controls show, before the grid is bound and the stored row is highlighted. State is
' shared only through session keys such as LoginType, LoginID, RecordLockSiteID, SitePageIndex and
' HighlightedSiteDatagridID.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Site
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The order of steps matters: redirects come first, then lookups, then the record load, then
    ''' RestoreDirtyData, then grid binding. Whatever RestoreDirtyData sets is therefore not
    ''' replaced by the database values loaded before it, and the grid binds only after the session
    ''' page index is applied.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Contact-type logins are sent to their own console page. The single-argument
        ' Response.Redirect ends the response, so none of the code below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))

        ' Clears the label on every request, so a message from an earlier failed request does not
        ' stay on screen through view state.
        ErrorMessage.Text = ""
        ' And evaluates both sides. A missing LCID compares as zero and is skipped, so only a
        ' stored non-zero culture ID is applied to the session.
        If Not IsNothing(Session("LCID")) And Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ' A missing LoggedIn key is taken as an expired session. This check comes after the
        ' Contact redirect, so contact logins never reach it.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")


        ' The referrer is saved only on first load. Referrers from BusinessUnit.aspx are
        ' ignored, so a trip there and back keeps the page that originally opened this one.
        ' A visit referred by this page itself keeps the earlier target too.
        If Page.IsPostBack = False AndAlso Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString, "BusinessUnit.aspx") < 1 AndAlso String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
            ' Stores the full referrer URL, including its query string, as the page to return to.
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' Tooltips are set only on the first request for the page.
        If Page.IsPostBack = False Then LoadToolTips()

        ' Late-bound variables are used because the business object and its recordsets are COM
        ' objects reached through CreateObject. i counts rows added to the business unit list.
        Dim i, Results, oRs, oData, oField
        Dim rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        i = 0

        ' Filled only when empty. The blank first item gives "no state" as the default choice, and
        ' the record load later overwrites it.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            oData = CreateObject("EasyAccess.biz")
            ' Every business call passes the login type, login ID and ASP.NET session ID taken
            ' from the current session.
            oRs = oData.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' EOF is checked before MoveFirst because moving on an empty recordset raises an
            ' error.
            If oRs.EOF = False Then
                oRs.MoveFirst()
                Do While oRs.EOF = False
                    State.Items.Add(New ListItem(oRs.Fields("State").Value))
                    oRs.MoveNext()
                Loop
            End If
            ' Each recordset is closed and the business object released before the next query
            ' reuses the same variables.
            oRs.Close()
            oData = Nothing
        End If

        If Status.Items.Count < 1 Then
            ' The blank item added here is given no value, so its Value reads back as its Text.
            ' The record load sets only Text on it, and that changes both.
            Status.Items.Add(" ")
            oData = CreateObject("EasyAccess.biz")
            oRs = oData.getCompanyStatusList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                Do While oRs.EOF = False
                    Status.Items.Add(oRs.Fields("CompanyStatus").Value)
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing
        End If

        ' Same fill-once pattern as State. The site's stored SLA later replaces item 0's text and
        ' value.
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            oData = CreateObject("EasyAccess.biz")
            oRs = oData.getSLAShortList("Site", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                Do While oRs.EOF = False
                    SLA.Items.Add(oRs.Fields("SLAName").Value)
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing
        End If

        If CompanyDropDown.Items.Count < 1 Then
            ' The blank company has value 0. Code further down treats value 0, or blank text, as
            ' "no company".
            CompanyDropDown.Items.Add(New ListItem("", 0))

            oData = CreateObject("EasyAccess.biz")
            ' The "1=1" filter matches every company, and the list is sorted by CompanyName.
            oRs = oData.EAget("Company", _
               "CompanyID, CompanyName", _
               "1=1", _
               99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                Do While oRs.EOF = False
                    CompanyDropDown.Items.Add(New ListItem(oRs.Fields("CompanyName").Value, oRs.Fields("CompanyID").Value))
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing
        End If

        ' Unlike the lists above, the business unit list is rebuilt on every first load, not only
        ' when empty. No company is chosen yet, so only units with CompanyID 0 or null are listed.
        If Page.IsPostBack = False Then
            BusinessUnitDropDown.Items.Clear()
            BusinessUnitDropDown.Items.Add(" ")
            BusinessUnitDropDown.Items(0).Text = " "
            BusinessUnitDropDown.Items(0).Value = 0
            ' i tracks the index of the item just added, which lets Text and Value be set on it.
            ' It starts at 0 because the blank item sits there. Rows with a null name are skipped
            ' without raising i, so the index stays in step: rows A, null, B put A at 1 and B at
            ' 2.
            i = 0

            oData = CreateObject("EasyAccess.biz")
            oRs = oData.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                Do While oRs.EOF = False
                    If IsDBNull(oRs.Fields("BusinessUnitName").Value) = False Then
                        i = i + 1
                        BusinessUnitDropDown.Items.Add(oRs.Fields("BusinessUnitName").Value)
                        BusinessUnitDropDown.Items(i).Text = oRs.Fields("BusinessUnitName").Value
                        BusinessUnitDropDown.Items(i).Value = oRs.Fields("BusinessUnitID").Value
                    End If
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing
        End If


        ' These fallbacks make sure each dependent dropdown holds at least a blank item with value
        ' 0. On first load, the organization, department and contact lists get their blank here,
        ' before the record load appends to them.
        If BusinessUnitDropDown.Items.Count < 1 Then
            BusinessUnitDropDown.Items.Add(New ListItem(" ", 0))
        End If

        If OrganizationDropDown.Items.Count < 1 Then
            OrganizationDropDown.Items.Add(New ListItem(" ", 0))
        End If

        If DepartmentDropDown.Items.Count < 1 Then
            DepartmentDropDown.Items.Add(New ListItem(" ", 0))
        End If

        If ContactDropDown.Items.Count < 1 Then
            ContactDropDown.Items.Add(New ListItem(" ", 0))
        End If


        ' A missing Language compares as an empty string and so differs from "English". Translate
        ' therefore also runs when no language is set, but only on first load.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        ' For a new site with no locked ID, the journal controls show, the attribute and
        ' attachment controls hide, and the journal tab button is disabled.
        If Page.IsPostBack = False And IsNothing(Session("RecordLockSiteID")) Then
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

        ' Attribute names come back distinct and sorted, and each item uses the name as both its
        ' text and its value.
        If AttributesList.Items.Count < 1 Then
            AttributesList.Items.Clear()
            AttributesList.Items.Add(" ")
            oData = CreateObject("EasyAccess.biz")
            oRs = oData.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Contact' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                Do While oRs.EOF = False
                    AttributesList.Items.Add(New ListItem(oRs.Fields("AttributeName").Value, oRs.Fields("AttributeName").Value))
                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing
        End If

        ' ValuesList gets only a blank placeholder here and is not queried in this method.
        If ValuesList.Items.Count < 1 Then
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

        SetLoginView()


        ' The existing record is read only on first load, so on postbacks the form keeps whatever
        ' the user has typed.
        If Not IsNothing(Session("RecordLockSiteID")) And Page.IsPostBack = False Then


            oData = CreateObject("EasyAccess.biz")
            ' The filter is built from Session("RecordLockSiteID"). If no row comes back, the form
            ' fields stay as they are, but the organization, department and contact lists below
            ' still load.
            oRs = oData.EAGet("Site, States", _
               "*", _
               "SiteID = " & Session("RecordLockSiteID"), _
               9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If oRs.EOF = False Then
                If IsDBNull(oRs.Fields("SiteName").Value) = False Then
                    Name.Text = oRs.Fields("SiteName").Value
                    ' The heading joins a translated "Site" word, looked up in application state
                    ' under the language name plus " Site", with the site name. The name is
                    ' HTML-encoded before it goes into the label.
                    Label1.Text = Application.Item(Session("Language") & " Site") & " " & Server.HtmlEncode(oRs.Fields("SiteName").Value)
                    ' Keeps the name as it was loaded in the session, apart from any later edits
                    ' to the Name box.
                    Session.Remove("OriginalSiteName")
                    Session.Add("OriginalSiteName", oRs.Fields("SiteName").Value)
                End If

                If IsDBNull(oRs.Fields("SiteID").Value) = False Then
                    DBID.Text = oRs.Fields("SiteID").Value
                End If

                If IsDBNull(oRs.Fields("StreetAddress").Value) = False Then
                    Address.Text = oRs.Fields("StreetAddress").Value
                End If

                If IsDBNull(oRs.Fields("City").Value) = False Then
                    City.Text = oRs.Fields("City").Value
                End If

                If IsDBNull(oRs.Fields("StateProv").Value) = False Then
                    ' The stored state replaces the blank item 0 and is selected. For example,
                    ' StateProv "ON" makes item 0 read "ON" with value "ON", even if that text
                    ' also appears further down the list.
                    State.Items(0).Text = oRs.Fields("StateProv").Value
                    State.Items(0).Value = oRs.Fields("StateProv").Value
                    State.SelectedIndex = 0
                End If

                If IsDBNull(oRs.Fields("Country").Value) = False Then
                    Country.Text = oRs.Fields("Country").Value
                End If

                If IsDBNull(oRs.Fields("PCode").Value) = False Then
                    Zip.Text = oRs.Fields("PCode").Value
                End If

                If IsDBNull(oRs.Fields("Phone").Value) = False Then
                    Phone.Text = oRs.Fields("Phone").Value
                End If

                If IsDBNull(oRs.Fields("Fax").Value) = False Then
                    Fax.Text = oRs.Fields("Fax").Value
                End If

                If IsDBNull(oRs.Fields("Status").Value) = False Then
                    ' Only Text is set. Because item 0 has no explicit value, its Value also reads
                    ' as the stored status, and as the first item it is the default choice.
                    Status.Items(0).Text = oRs.Fields("Status").Value
                End If

                If IsDBNull(oRs.Fields("Comments").Value) = False Then
                    Comment.Text = oRs.Fields("Comments").Value
                End If

                If IsDBNull(oRs.Fields("SLAName").Value) = False Then
                    SLA.Items(0).Text = oRs.Fields("SLAName").Value
                    SLA.Items(0).Value = oRs.Fields("SLAName").Value
                    SLA.SelectedIndex = 0
                End If

                If IsDBNull(oRs.Fields("StartDate").Value) = False Then
                    StartDate.Text = oRs.Fields("StartDate").Value
                End If

                If IsDBNull(oRs.Fields("EndDate").Value) = False Then
                    EndDate.Text = oRs.Fields("EndDate").Value
                End If

                If IsDBNull(oRs.Fields("ExpiryDate").Value) = False Then
                    ExpiryDate.Text = oRs.Fields("ExpiryDate").Value
                End If

                If IsDBNull(oRs.Fields("RenewalDate").Value) = False Then
                    RenewalDate.Text = oRs.Fields("RenewalDate").Value
                End If

                ' The company list is rebuilt with the site's company first, then a blank with
                ' value 0, then every company. The first item is the default choice, so the
                ' current company shows as selected and also appears again in the full list. A
                ' site with no company puts the blank first instead.
                CompanyDropDown.Items.Clear()
                If IsDBNull(oRs.Fields("CompanyName").Value) = False And IsDBNull(oRs.Fields("CompanyID").Value) = False Then
                    CompanyDropDown.Items.Add(New ListItem(oRs.Fields("CompanyName").Value, oRs.Fields("CompanyID").Value))
                End If
                CompanyDropDown.Items.Add(New ListItem("", 0))

                Dim oData1, oWs1
                oData1 = CreateObject("EasyAccess.biz")
                oWs1 = oData1.EAget("Company", _
                   "CompanyID, CompanyName", _
                   "1=1", _
                   99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oWs1.EOF = False Then
                    Do While oWs1.EOF = False
                        CompanyDropDown.Items.Add(New ListItem(oWs1.Fields("CompanyName").Value, oWs1.Fields("CompanyID").Value))
                        oWs1.MoveNext()
                    Loop
                End If
                oWs1.Close()
                oData1 = Nothing


                ' Same layout for business units: the site's unit first if there is one, then a
                ' blank 0, then the units added below.
                BusinessUnitDropDown.Items.Clear()
                If IsDBNull(oRs.Fields("BusinessUnitName").Value) = False And IsDBNull(oRs.Fields("BusinessUnitID").Value) = False Then
                    BusinessUnitDropDown.Items.Add(New ListItem(oRs.Fields("BusinessUnitName").Value, oRs.Fields("BusinessUnitID").Value))
                End If
                BusinessUnitDropDown.Items.Add(New ListItem("", 0))

                ' With no explicit selection, SelectedItem is the first item, which is the site's
                ' company or the blank. A numeric non-zero value such as 12 loads units filtered
                ' by "CompanyID = 12".
                If IsNothing(CompanyDropDown.SelectedItem) = False Then
                    If IsNumeric(CompanyDropDown.SelectedItem.Value) = True Then
                        If CompanyDropDown.SelectedItem.Value <> 0 Then
                            oData1 = CreateObject("EasyAccess.biz")
                            oWs1 = oData1.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & Trim(CompanyDropDown.SelectedItem.Value), 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            If oWs1.EOF = False Then
                                Do While oWs1.EOF = False

                                    If IsDBNull(oWs1.Fields("BusinessUnitName").Value) = False And IsDBNull(oWs1.Fields("BusinessUnitID").Value) = False Then
                                        BusinessUnitDropDown.Items.Add(New ListItem(oWs1.Fields("BusinessUnitName").Value, oWs1.Fields("BusinessUnitID").Value))
                                    End If

                                    oWs1.MoveNext()
                                Loop
                            End If
                            oWs1.Close()
                            oData1 = Nothing
                        End If
                    End If
                End If

                ' Company-less sites get the units with CompanyID 0 or null. SelectedItem is not
                ' Nothing here, because the blank company was added unconditionally above.
                If Trim(CompanyDropDown.SelectedItem.Text) = "" Then
                    oData1 = CreateObject("EasyAccess.biz")
                    oWs1 = oData1.EAGet("BusinessUnit",
                    "BusinessUnitID, BusinessUnitName",
                    "CompanyID = 0 or CompanyID Is Null",
                    99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oWs1.EOF = False Then
                        Do While oWs1.EOF = False

                            If IsDBNull(oWs1.Fields("BusinessUnitName").Value) = False And IsDBNull(oWs1.Fields("BusinessUnitID").Value) = False Then
                                BusinessUnitDropDown.Items.Add(New ListItem(oWs1.Fields("BusinessUnitName").Value, oWs1.Fields("BusinessUnitID").Value))
                            End If

                            oWs1.MoveNext()
                        Loop
                    End If
                    oWs1.Close()
                    oData1 = Nothing
                End If

            End If
            ' The site recordset is closed here whether or not a row was found.
            oRs.Close()
            oData = Nothing

            ' Organizations, departments and contacts are filtered on the locked site ID and added
            ' after the blank 0 item. The blank therefore stays first and is the default choice.
            oData = CreateObject("EasyAccess.biz")
            oRs = oData.EAget("Organization o", "o.OrganizationID, o.OrganizationName", "o.SiteID = " & Session("RecordLockSiteID"), 99999, "o.OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                Do While oRs.EOF = False

                    If IsDBNull(oRs.Fields("OrganizationName").Value) = False And IsDBNull(oRs.Fields("OrganizationID").Value) = False Then
                        OrganizationDropDown.Items.Add(New ListItem(oRs.Fields("OrganizationName").Value, oRs.Fields("OrganizationID").Value))
                    End If

                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing

            oData = CreateObject("EasyAccess.biz")
            oRs = oData.EAget("Department", "DepartmentID, DepartmentName", "SiteID = " & Session("RecordLockSiteID"), 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                Do While oRs.EOF = False

                    If IsDBNull(oRs.Fields("DepartmentName").Value) = False And IsDBNull(oRs.Fields("DepartmentID").Value) = False Then
                        DepartmentDropDown.Items.Add(New ListItem(oRs.Fields("DepartmentName").Value, oRs.Fields("DepartmentID").Value))
                    End If

                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing


            oData = CreateObject("EasyAccess.biz")
            ' Contacts are sorted by last name, then first name, and shown as "First Last". Rows
            ' missing either name or the ID are skipped.
            oRs = oData.EAget("Contact", "ContactID, FirstName, LastName", "SiteID = " & Session("RecordLockSiteID"), 99999, "LastName, FirstName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                Do While oRs.EOF = False

                    If IsDBNull(oRs.Fields("FirstName").Value) = False And IsDBNull(oRs.Fields("LastName").Value) = False And IsDBNull(oRs.Fields("ContactID").Value) = False Then
                        ContactDropDown.Items.Add(New ListItem(oRs.Fields("FirstName").Value & " " & oRs.Fields("LastName").Value, oRs.Fields("ContactID").Value))
                    End If

                    oRs.MoveNext()
                Loop
            End If
            oRs.Close()
            oData = Nothing

            ' Once a record exists, the save button takes the translated "Modify" caption from
            ' application state.
            SaveOffice.Text = Application.Item(Session("Language") & " Modify")

            ' These tab buttons need an existing site ID, so they are enabled only in this branch.
            ' A later block disables them again when no ID is set.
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
            DeleteOffice.Enabled = True

            ' The journal controls show unless the grid type is Attributes or Attachments, so
            ' "Clear" or any other value falls through to the journal layout. The button for the
            ' panel on show is disabled.
            If Session("SiteDatagridType") = "JournalEntries" Then
                JournalEntry.Visible = True
                SaveJournal.Visible = True
                DeleteJournalEntry.Visible = True
                DeleteJournalEntryYes.Visible = True
                DeleteJournalEntryNo.Visible = True
                JournalEntriesButton.Enabled = False
                JournalEntry.Enabled = True
            ElseIf Session("SiteDatagridType") = "Attributes" Or Session("SiteDatagridType") = "Attachments" Then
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

            ' Attribute editing controls show only for the Attributes grid type, and in that case
            ' the Attributes button is disabled.
            If Session("SiteDatagridType") = "Attributes" Then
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

            ' Attachment controls show only for the Attachments grid type, and in that case the
            ' Attachments button is disabled.
            If Session("SiteDatagridType") = "Attachments" Then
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

        ' RestoreDirtyData runs after the record and all the lists are loaded, so its values are
        ' the last ones applied on first load.
        If Page.IsPostBack = False Then RestoreDirtyData()

        ' With no locked site, the tab and save buttons are disabled on every request, including
        ' postbacks. This overrides any enabling done earlier in this method.
        If IsNothing(Session("RecordLockSiteID")) Then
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
            DeleteOffice.Enabled = True
        End If

        ' Only the presence of SiteInitialLoad is tested, not its False value, so this runs once
        ' per session. The "1=2" criteria match no rows, which leaves the grid empty until a
        ' search sets new criteria.
        If Page.IsPostBack = False And IsNothing(Session("SiteInitialLoad")) Then
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "1=2")
            Session.Add("SiteInitialLoad", False)
        End If

        ' A missing grid type defaults to "Clear". Every later check on SiteDatagridType therefore
        ' sees a value.
        If IsNothing(Session("SiteDatagridType")) Then
            Session.Add("SiteDatagridType", "Clear")
        End If

        ' The saved page index is applied before BindData, so binding renders that page, and the
        ' highlighted index below refers to a row on it.
        If IsNothing(Session("SitePageIndex")) = False Then DataGrid1.CurrentPageIndex = Session("SitePageIndex")
        BindData(Session("SiteDatagridType"))
        ' The stored index is a row position within the bound page, and that row is drawn in gray
        ' with white text.
        If IsNothing(Session("HighlightedSiteDatagridID")) = False Then
            DataGrid1.SelectedIndex = Session("HighlightedSiteDatagridID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        ' Once a grid row has been highlighted, the add and save actions are enabled. Show,
        ' save-to-disk and delete are enabled only for the grid type they act on.
        If IsNothing(Session("HighlightedSiteDatagridID")) = False Then
            AddAttachment.Enabled = True
            SaveAttribute.Enabled = True
            SaveJournal.Enabled = True
            If IsNothing(Session("SiteDatagridType")) = False Then
                If Session("SiteDatagridType") = "Attachments" Then
                    ShowAttachment.Enabled = True
                    SaveToDisk.Enabled = True
                    DeleteAttachment.Enabled = True
                Else
                    ShowAttachment.Enabled = False
                    SaveToDisk.Enabled = False
                    DeleteAttachment.Enabled = False
                End If

                If Session("SiteDatagridType") = "Attributes" Then
                    DeleteAttribute.Enabled = True
                Else
                    DeleteAttribute.Enabled = False
                End If

                ' In journal mode, the save button becomes "Modify Journal Entry". The entry text
                ' is read only on first load, so a postback keeps what the user typed.
                If Session("SiteDatagridType") = "JournalEntries" Then
                    DeleteJournalEntry.Enabled = True
                    SaveJournal.Text = Application.Item(Session("Language") & " Modify Journal Entry")

                    If Page.IsPostBack = False Then
                        oData = CreateObject("EasyAccess.biz")
                        ' The entry is fetched by Session("RecordLockSiteJournalEntryID"), and a
                        ' null entry text leaves the box unchanged.
                        oRs = oData.EAget("JournalEntry", "*", "JournalEntryID = " & Session("RecordLockSiteJournalEntryID"), 99999, "JournalEntryID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If oRs.EOF = False Then
                            If IsDBNull(oRs.Fields("JournalEntry").Value) = False Then
                                JournalEntry.Text = oRs.Fields("JournalEntry").Value
                            End If
                        End If
                        oRs.Close()
                        oData = Nothing
                    End If

                Else
                    DeleteJournalEntry.Enabled = False
                End If
            Else
                ' With no grid type in the session, the attachment actions stay disabled.
                ShowAttachment.Enabled = False
                SaveToDisk.Enabled = False
                DeleteAttachment.Enabled = False
            End If
        End If

        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub

' The handler does not resume, so every step after the failing line is skipped for this request.
Err_Handler:
        ' The error description is HTML-encoded before it is written into the label.
        ErrorMessage.Text = Server.HtmlEncode(Err.Description)
        ' oRs holds whichever recordset was in use last. It is closed only if it is still open, so
        ' closing it twice raises no new error.
        If Not IsNothing(oRs) Then If oRs.State = ADODB.ObjectStateEnum.adStateOpen Then oRs.Close()

    End Sub
End Class
