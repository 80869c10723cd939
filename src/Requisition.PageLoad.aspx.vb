Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data
Partial Public Class Requisition
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Prepares the requisition page on every request. It first sends away contacts, expired
    ''' sessions and users without Read permission, then fills each empty drop-down list from its
    ''' lookup query. When a requisition ID is waiting in session and the request is not a postback,
    ''' it checks and takes the record lock and loads the requisition row into the form. It then
    ''' rebuilds the cascading company, unit, site, organization, department and categorization
    ''' lists around the stored values and shows counts of related records. Last, it applies view
    ''' settings, restored unsaved values and a contact picked on another page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With Tracing "False", every error goes to ErrorHandler and is shown as a message. With
        ' any other value, errors propagate to the page.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Contact logins go to their console page. Redirect ends the request, so none of the code
        ' below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' A missing or zero LCID leaves the session culture as it is. Any other value becomes
        ' Session.LCID, which changes how the dates and numbers loaded below are turned into text.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Cleared on every request, so a message written by an earlier request is not shown again.
        ErrorMessage.Text = ""
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Read permission on Requisition is needed to see the page at all. Delete and Modify are
        ' checked later and only enable or disable single buttons.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") <> True Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' LDAP-Agent logins skip the StillLoggedIn check; every other login type must pass it.
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If
        Dim flgPermitted As Boolean
        Dim vntIncidentID
        ' The heading shows the ID of the requisition this session holds, or the localized generic
        ' title when it holds none. A loaded record overwrites the heading further down.
        If Not IsNothing(Session("RecordLockRequisitionID")) Then
            IncidentLabel.Text = "Requisition " & Session("RecordLockRequisitionID")
        Else
            IncidentLabel.Text = Application.Item(Session("Language") & " Requisition")
        End If
        ' Tooltip texts are assigned only on the first request, and only when the language is not
        ' English. ContactInformation and Resolution are each assigned twice in this block, so
        ' their later texts are the ones kept.
        If Not Session("Language") = "English" Then
            If Not Page.IsPostBack Then
                IncidentID.ToolTip = "Current Requisition ID"
                IncidentIDLabel.ToolTip = "Current RequisitionID"
                PriorityLabel.ToolTip = "Please select a Priority"
                StatusLabel.ToolTip = "Please select a Status"
                CreateDate.ToolTip = "Please enter the Start Date for the Requisition"
                CompletionDate.ToolTip = "Please enter the Completion Date for the Requisition"
                SLA.ToolTip = "Please select an SLA for the Requisition"
                ProductLabel.ToolTip = "Please select the Tier 1"
                VersionLabel.ToolTip = "Please select the Tier 2"
                Platformlabel.ToolTip = "Please select the Tier 3"
                DatabaseLabel.ToolTip = "Please select the Tier 4"
                AssignedDate.ToolTip = "Please enter the Assigned Date for the Requisition to this Vendor"
                ServiceType.ToolTip = "Please select the Service Type for the Requisition"
                Duration.ToolTip = "Duration is the difference between Start Date and Resolution Date according to Business Hours"
                Sequence.ToolTip = "Please enter the Sequence as a whole Number. Used for relating this Requisition to a Project."
                ContactInformation.ToolTip = "Please enter information about the person requesting service"
                Summary.ToolTip = "Please enter the Summary of this Requisition. Be brief and to the point, more information can be added in the Worklog."
                Resolution.ToolTip = "Please enter the Resolution of this Requisition"
                AssignedToLabel.ToolTip = "Please select an Agent to assign to this Requisition"
                AssignedToGroup.ToolTip = "Please select a Group to assign to this Requisition"
                Submitter.ToolTip = "The person whom originally created the Requisition"
                DeleteRequisition.ToolTip = "Click here to delete the current Requisition"
                StartNewIncident.ToolTip = "Click here to start a new Requisition"
                SaveIncident.ToolTip = "Click here to save the Requisition"
                Assign.ToolTip = "Please select the Group to Assign to this Requisition"
                ContactID.ToolTip = "Please select a Contact"
                FirstName.ToolTip = "Please enter the First Name of the Contact"
                CompanyLabel.ToolTip = "Please select the Company for the Contact"
                LastName.ToolTip = "Please enter the Last Name of the Contact"
                Address.ToolTip = "Please enter the Address of the Contact"
                Phone.ToolTip = "Please enter the Phone Number of the Contact"
                City.ToolTip = "Please enter the City of the Contact"
                EMail.ToolTip = "Please enter the E-Mail of the Contact"
                State.ToolTip = "Please enter the State or Province of the Contact"
                Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
                YesButton.ToolTip = "Click here to confirm you want to delete the current Requisition"
                NoButton.ToolTip = "Click here to not delete the current Requisition"
                IncidentButton.ToolTip = "Current page - Requisition"
                SearchButton.ToolTip = "Click here to Search for Requisitions"
                SummaryLabel.ToolTip = "Please enter an Requisition Summary"
                ContactInformation.ToolTip = "Please enter the information about the person requesting this Requisition"
                Resolution.ToolTip = "Information about what resolved the Requisition"
                Assignmentlabel.ToolTip = "Information about whom is Assigned to the Requisition"
                Categorizationlabel.ToolTip = "Information about how the Requisition has been Categorized"
                IncidentDescriptionLabel.ToolTip = "Information describing this Requisition"
                Priority.ToolTip = "Please select a Priority"
                CompanyDropDownList.ToolTip = "Please select a Company for this Requisition"
                AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"
            End If
        End If
        If Not Session("Language") = "English" Then
            If Not Page.IsPostBack Then
                ' Translate runs only on the first non-English request, after the tooltips above
                ' have been set.
                Translate()
            End If
        End If
        Dim StatesADORecordset As New ADODB.Recordset
        Dim PriorityADORecordset As New ADODB.Recordset
        Dim ProductsADORecordset As ADODB.Recordset
        Dim SLAADORecordset As ADODB.Recordset
        Dim CompanyADORecordset As ADODB.Recordset
        Dim OrganizationADORecordset As ADODB.Recordset
        Dim DepartmentADORecordset As ADODB.Recordset
        Dim SiteADORecordset As ADODB.Recordset
        Dim BusinessUnitADORecordset As ADODB.Recordset
        Dim ServiceTypeADORecordset As ADODB.Recordset
        Dim UrgencyADORecordset As ADODB.Recordset
        Dim ImpactADORecordset As ADODB.Recordset
        Dim ContactsADORecordset As ADODB.Recordset
        Dim GroupADORecordset As ADODB.Recordset
        Dim AgentADORecordset As ADODB.Recordset
        Dim objBizLogicVB
        Dim ProductArray()
        Dim VersionArray()
        Dim PlatformArray()
        Dim DatabaseArray()
        Dim ContactIDArray()
        Dim CategorizationsADORecordset As ADODB.Recordset
        Dim ADORecordset As ADODB.Recordset
        Dim VersionADORecordset As ADODB.Recordset
        Dim PlatformADORecordset As ADODB.Recordset
        Dim DatabaseADORecordset As ADODB.Recordset
        Dim DR As DataRow
        Dim ds As DataSet
        Dim Count As Integer
        Dim WorklogCount As Int32
        Dim GroupsAdded As Boolean
        ' ds starts as an empty DataSet, so it is not Nothing before the first query replaces it.
        ds = New DataSet
        ' Each list is filled only while it has no items, so once a postback restores its items
        ' the query is skipped. The leading single-space item is the blank entry. For several
        ' lists, the record load later writes the stored value into this first item's text.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            StatesADORecordset = objBizLogicVB.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is called only when rows exist, since moving to the first row of an empty
            ' ADO recordset raises an error.
            If Not StatesADORecordset.EOF Then
                StatesADORecordset.MoveFirst()
            End If
            Do While Not StatesADORecordset.EOF
                ' Item text joins the short name and the full name, while the value is the short
                ' name alone. For example, the text is "ON - Ontario" with value "ON".
                State.Items.Add(New ListItem(StatesADORecordset.Fields("ShortName").Value & " - " & StatesADORecordset.Fields("State").Value, StatesADORecordset.Fields("ShortName").Value))
                StatesADORecordset.MoveNext()
            Loop
            StatesADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            ' Statuses for the Requisition module reuse the priority recordset variable. Rows with
            ' a null Status are skipped.
            PriorityADORecordset = objBizLogicVB.getStatusList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not PriorityADORecordset.EOF Then
                PriorityADORecordset.MoveFirst()
            End If
            Do While Not PriorityADORecordset.EOF
                If Not IsDBNull(PriorityADORecordset.Fields("Status").Value) Then
                    Status.Items.Add(PriorityADORecordset.Fields("Status").Value)
                End If
                PriorityADORecordset.MoveNext()
            Loop
            PriorityADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        If StatusReason.Items.Count < 1 Then
            StatusReason.Items.Add(" ")
        End If
        If ApprovalStatus.Items.Count < 1 Then
            ApprovalStatus.Items.Add(" ")
        End If
        If Priority.Items.Count < 1 Then
            Priority.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            PriorityADORecordset = objBizLogicVB.getPriorityList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The recordset is sorted on PriorityID before reading, so the list runs in ID order
            ' whatever order the query returned.
            PriorityADORecordset.Sort = "PriorityID Asc"
            If Not PriorityADORecordset.EOF Then
                PriorityADORecordset.MoveFirst()
            End If
            Do While Not PriorityADORecordset.EOF
                If Not IsDBNull(PriorityADORecordset.Fields("PriorityID").Value) Then
                    ' A ListItem built from text alone uses that text as its value as well.
                    Priority.Items.Add(New ListItem(PriorityADORecordset.Fields("PriorityID").Value))
                End If
                PriorityADORecordset.MoveNext()
            Loop
            PriorityADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            objBizLogicVB = CreateObject("BizClass.NET")
            ' The filter keeps products for the Requisition module or with no module. Of those, it
            ' keeps products with no company or whose company is the name of a group the logged-in
            ' agent belongs to. "Group by Product" travels inside the filter text, so each product
            ' comes once. The login ID has its quotes doubled because it sits inside a quoted
            ' literal.
            ds = objBizLogicVB.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' This business object returns a DataSet rather than an ADO recordset, so rows are
            ' read from its first table.
            For Each DR In ds.Tables(0).Rows
                Product.Items.Add(DR("Product").ToString)
            Next
            ds.Dispose()
        End If
        ' Version, Platform and Database start with just the blank item. They depend on the chosen
        ' product and are filled only when a record is loaded.
        If Version.Items.Count < 1 Then Version.Items.Add(" ")
        If Platform.Items.Count < 1 Then Platform.Items.Add(" ")
        If Database.Items.Count < 1 Then Database.Items.Add(" ")
        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            SLAADORecordset = objBizLogicVB.getSLAShortList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not SLAADORecordset.EOF Then
                SLAADORecordset.MoveFirst()
            End If
            Do While Not SLAADORecordset.EOF
                SLA.Items.Add(SLAADORecordset.Fields("SLAName").Value)
                SLAADORecordset.MoveNext()
            Loop
            SLAADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        ' Both Agent and LDAP-Agent logins get the full company list. The business unit, site,
        ' organization and department lists below are filled only for "Agent"; every other login
        ' type sees only the blank entry.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
            If CompanyDropDownList.Items.Count < 1 Then
                ' Count is the index of the item just added and starts at 1 because index 0 is the
                ' blank. Rows with a null name are skipped without moving Count, so Text and Value
                ' are always set on the item that was just added.
                Count = 1
                CompanyDropDownList.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                CompanyADORecordset = objBizLogicVB.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not CompanyADORecordset.EOF Then
                    CompanyADORecordset.MoveFirst()
                End If
                Do While Not CompanyADORecordset.EOF
                    If Not IsDBNull(CompanyADORecordset.Fields("CompanyName").Value) Then
                        CompanyDropDownList.Items.Add(CompanyADORecordset.Fields("CompanyName").Value)
                        CompanyDropDownList.Items(Count).Text = CompanyADORecordset.Fields("CompanyName").Value
                        CompanyDropDownList.Items(Count).Value = CompanyADORecordset.Fields("CompanyName").Value
                        Count = Count + 1
                    End If
                    CompanyADORecordset.MoveNext()
                Loop
                CompanyADORecordset.Close()
                objBizLogicVB = Nothing
            End If
        Else
            If CompanyDropDownList.Items.Count < 1 Then CompanyDropDownList.Items.Add(" ")
        End If
        If Session("LoginType") = "Agent" Then
            If BusinessUnit.Items.Count < 1 Then
                Count = 1
                BusinessUnit.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                ' Business units, sites, organizations and departments are ordered by their ID,
                ' not by their name.
                BusinessUnitADORecordset = objBizLogicVB.EAget("BusinessUnit", "BusinessUnitName", "1=1", 99999, "BusinessUnitID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not BusinessUnitADORecordset.EOF Then
                    BusinessUnitADORecordset.MoveFirst()
                End If
                Do While Not BusinessUnitADORecordset.EOF
                    If Not IsDBNull(BusinessUnitADORecordset.Fields("BusinessUnitName").Value) Then
                        BusinessUnit.Items.Add(BusinessUnitADORecordset.Fields("BusinessUnitName").Value)
                    End If
                    BusinessUnitADORecordset.MoveNext()
                    Count = Count + 1
                Loop
                BusinessUnitADORecordset.Close()
                objBizLogicVB = Nothing
            End If
        Else
            If BusinessUnit.Items.Count < 1 Then BusinessUnit.Items.Add(" ")
        End If
        If Session("LoginType") = "Agent" Then
            If SiteDropDownList.Items.Count < 1 Then
                Count = 1
                SiteDropDownList.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                SiteADORecordset = objBizLogicVB.EAGet("Site", "SiteName", "1=1", 99999, "SiteID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not SiteADORecordset.EOF Then
                    SiteADORecordset.MoveFirst()
                End If
                Do While Not SiteADORecordset.EOF
                    If Not IsDBNull(SiteADORecordset.Fields("SiteName").Value) Then
                        SiteDropDownList.Items.Add(SiteADORecordset.Fields("SiteName").Value)
                    End If
                    SiteADORecordset.MoveNext()
                    Count = Count + 1
                Loop
                SiteADORecordset.Close()
                objBizLogicVB = Nothing
            End If
        Else
            If SiteDropDownList.Items.Count < 1 Then SiteDropDownList.Items.Add(" ")
        End If
        If Session("LoginType") = "Agent" Then
            If Organization.Items.Count < 1 Then
                Count = 1
                Organization.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                OrganizationADORecordset = objBizLogicVB.EAGet("Organization", "OrganizationName", "1=1", 99999, "OrganizationID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not OrganizationADORecordset.EOF Then
                    OrganizationADORecordset.MoveFirst()
                End If
                Do While Not OrganizationADORecordset.EOF
                    If Not IsDBNull(OrganizationADORecordset.Fields("OrganizationName").Value) Then
                        Organization.Items.Add(OrganizationADORecordset.Fields("OrganizationName").Value)
                    End If
                    OrganizationADORecordset.MoveNext()
                    Count = Count + 1
                Loop
                OrganizationADORecordset.Close()
                objBizLogicVB = Nothing
            End If
        Else
            If Organization.Items.Count < 1 Then Organization.Items.Add(" ")
        End If
        If Session("LoginType") = "Agent" Then
            If Department.Items.Count < 1 Then
                Count = 1
                Department.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                DepartmentADORecordset = objBizLogicVB.EAget("Department", "DepartmentName", "1=1", 99999, "DepartmentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not DepartmentADORecordset.EOF Then
                    DepartmentADORecordset.MoveFirst()
                End If
                Do While Not DepartmentADORecordset.EOF
                    If Not IsDBNull(DepartmentADORecordset.Fields("DepartmentName").Value) Then
                        Department.Items.Add(DepartmentADORecordset.Fields("DepartmentName").Value)
                    End If
                    DepartmentADORecordset.MoveNext()
                    Count = Count + 1
                Loop
                DepartmentADORecordset.Close()
                objBizLogicVB = Nothing
            End If
        Else
            If Department.Items.Count < 1 Then Department.Items.Add(" ")
        End If
        If ContactID.Items.Count < 1 Then
            ContactID.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            ' Contact login types get only their own contact ID. Other logins get every contact,
            ' and both lists are sorted by ContactID.
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ContactsADORecordset = objBizLogicVB.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ContactsADORecordset = objBizLogicVB.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ContactsADORecordset.Sort = "ContactID Asc"
            If Not ContactsADORecordset.EOF Then
                ContactsADORecordset.MoveFirst()
            End If
            Do While Not ContactsADORecordset.EOF
                If Not IsDBNull(ContactsADORecordset.Fields("ContactID").Value) Then
                    ContactID.Items.Add(New ListItem(ContactsADORecordset.Fields("ContactID").Value))
                End If
                ContactsADORecordset.MoveNext()
            Loop
            ContactsADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        ' The group list is rebuilt while it holds fewer than two items, meaning nothing or only
        ' the blank. Clearing first keeps a second blank from piling up. Active groups other than
        ' the one named Contacts are listed between a leading and a trailing blank. For example,
        ' groups A and B give " ", "A", "B", " ".
        If AssignedToGroup.Items.Count < 2 Then
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            GroupADORecordset = objBizLogicVB.EAGet("Groups", "GroupName", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 99999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not GroupADORecordset.EOF Then
                GroupADORecordset.MoveFirst()
            End If
            Do While Not GroupADORecordset.EOF
                If Not IsDBNull(GroupADORecordset.Fields("GroupName").Value) Then
                    AssignedToGroup.Items.Add(GroupADORecordset.Fields("GroupName").Value)
                End If
                GroupADORecordset.MoveNext()
            Loop
            GroupADORecordset.Close()
            objBizLogicVB = Nothing
            AssignedToGroup.Items.Add(" ")
        End If
        ' The agent list is framed by a leading and a trailing blank in the same way. The manager
        ' list below gets only the leading blank.
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            AgentADORecordset = objBizLogicVB.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not AgentADORecordset.EOF Then
                AgentADORecordset.MoveFirst()
                Do While Not AgentADORecordset.EOF
                    If Not IsDBNull(AgentADORecordset.Fields("AgentID").Value) Then
                        AssignedTo.Items.Add(AgentADORecordset.Fields("AgentID").Value)
                    End If
                    AgentADORecordset.MoveNext()
                Loop
            End If
            AgentADORecordset.Close()
            objBizLogicVB = Nothing
            AssignedTo.Items.Add(" ")
        End If
        If Manager.Items.Count < 1 Then
            Manager.Items.Clear()
            Manager.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            AgentADORecordset = objBizLogicVB.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not AgentADORecordset.EOF Then
                AgentADORecordset.MoveFirst()
                Do While Not AgentADORecordset.EOF
                    If Not IsDBNull(AgentADORecordset.Fields("AgentID").Value) Then
                        Manager.Items.Add(AgentADORecordset.Fields("AgentID").Value)
                    End If
                    AgentADORecordset.MoveNext()
                Loop
            End If
            AgentADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            ' Impact, urgency and service type lists are limited to values defined for the
            ' Requisition module.
            ImpactADORecordset = objBizLogicVB.EAGet("Impact", "Impact", "EAModule='Requisition'", 99999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not ImpactADORecordset.EOF Then
                ImpactADORecordset.MoveFirst()
            End If
            Do While Not ImpactADORecordset.EOF
                If Not IsDBNull(ImpactADORecordset.Fields("Impact").Value) Then
                    Impact.Items.Add(ImpactADORecordset.Fields("Impact").Value)
                End If
                ImpactADORecordset.MoveNext()
            Loop
            ImpactADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        If Urgency.Items.Count < 1 Then
            Urgency.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            UrgencyADORecordset = objBizLogicVB.EAGet("Urgency", "Urgency", "EAModule='Requisition'", 99999, "Urgency Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not UrgencyADORecordset.EOF Then
                UrgencyADORecordset.MoveFirst()
            End If
            Do While Not UrgencyADORecordset.EOF
                If Not IsDBNull(UrgencyADORecordset.Fields("Urgency").Value) Then
                    Urgency.Items.Add(UrgencyADORecordset.Fields("Urgency").Value)
                End If
                UrgencyADORecordset.MoveNext()
            Loop
            UrgencyADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        If ServiceType.Items.Count < 1 Then
            ServiceType.Items.Add(" ")
            objBizLogicVB = CreateObject("BeldaLia.biz")
            ServiceTypeADORecordset = objBizLogicVB.EAGet("ServiceType", "ServiceType", "EAModule='Requisition'", 99999, "ServiceType Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not ServiceTypeADORecordset.EOF Then
                ServiceTypeADORecordset.MoveFirst()
            End If
            Do While Not ServiceTypeADORecordset.EOF
                If Not IsDBNull(ServiceTypeADORecordset.Fields("ServiceType").Value) Then
                    ServiceType.Items.Add(ServiceTypeADORecordset.Fields("ServiceType").Value)
                End If
                ServiceTypeADORecordset.MoveNext()
            Loop
            ServiceTypeADORecordset.Close()
            objBizLogicVB = Nothing
        End If
        ' The StartNewRequisition flag clears the form once and is then reset to "False", so the
        ' next request does not clear it again.
        If Session("StartNewRequisition") = "True" Then
            ClearRequisition()
            Session.Remove("StartNewRequisition")
            Session.Add("StartNewRequisition", "False")
        End If
        objBizLogicVB = CreateObject("BeldaLia.biz")
        ' Users without Delete permission get a disabled delete button. The confirm handler checks
        ' the same permission again before deleting anything.
        flgPermitted = objBizLogicVB.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizLogicVB = Nothing
        If flgPermitted <> True Then
            DeleteRequisition.Enabled = False
        End If
        ' The requisition to open is taken from RecordLockRequisitionIDTryAndGetLock. A numeric
        ' value is written back unchanged, so it stays in session for later requests.
        If Not IsNothing(Session("RecordLockRequisitionIDTryAndGetLock")) Then
            vntIncidentID = Session("RecordLockRequisitionIDTryAndGetLock")
        End If
        If Not IsNothing(vntIncidentID) Then
            If IsNumeric(vntIncidentID) Then
                Session.Remove("RecordLockRequisitionIDTryAndGetLock")
                Session.Add("RecordLockRequisitionIDTryAndGetLock", vntIncidentID)
            End If
        End If
        ' With no requisition waiting there is nothing to delete, print or build knowledge from,
        ' so those three buttons are disabled.
        If vntIncidentID Is Nothing Then
            DeleteRequisition.Enabled = False
            PrintRequisition.Enabled = False
            CreateKB.Enabled = False
        End If
        ' An ID of -1 shows the license message from Application state and stops the load before
        ' any lock or record work. When vntIncidentID is Nothing this comparison is false, because
        ' Nothing compares as zero.
        If vntIncidentID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current Requisition license has expired, or your 90 day trial may have past. Please contact BeldaLia Business Solutions sales at 888-337-7720 or 905-729-3459 or visit our site at http://www.BeldaLia.biz .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The record is loaded only on the first request, so a postback keeps the user's edits
        ' instead of reloading the stored values.
        If Not vntIncidentID Is Nothing And Page.IsPostBack = False Then
            Dim strAgent As String
            Dim objLockBizLogicVB
            Dim strCurrentAgent As String
            Dim flgRecordLock As Boolean
            Dim flgGetRecordLock As Boolean
            strAgent = Session("LoginID")
            ' Before the new ID is locked, any lock this login holds on the requisition already
            ' recorded in session is deleted. This keeps switching records from leaving the old
            ' record locked by this user.
            If Not IsNothing(Session("RecordLockRequisitionID")) Then
                objLockBizLogicVB = CreateObject("BeldaLia.biz")
                flgRecordLock = objLockBizLogicVB.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockRequisitionID") & " And EAModule = 'Requisition' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objLockBizLogicVB = Nothing
            End If
            ' Only positive IDs go through locking. Zero, or a negative ID other than -1, skips
            ' locking, but the record is still read.
            If vntIncidentID > 0 Then
                objLockBizLogicVB = CreateObject("BeldaLia.biz")
                ' The result is treated as free when it is the text "False". Any other value is
                ' taken as the login ID of the current holder.
                strCurrentAgent = objLockBizLogicVB.checkRecordLock(vntIncidentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objLockBizLogicVB = Nothing
                ' When another login holds the lock, the session still records the ID so the page
                ' shows the record, and LockIncident is called. The holder's name passes through
                ' VBScriptStringText before it goes into the message script.
                If strCurrentAgent <> "False" And strCurrentAgent <> Session("LoginID") Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Requisition is currently locked by " & VBScriptStringText(strCurrentAgent) & ". You will not be able to make changes to this Requisition."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Session.Remove("RecordLockRequisitionID")
                    Session.Add("RecordLockRequisitionID", vntIncidentID)
                    LockIncident()
                Else
                    ' A lock already held by this same login is deleted first and then taken again
                    ' through getRecordLock.
                    If strCurrentAgent = Session("LoginID") Then
                        objLockBizLogicVB = CreateObject("BeldaLia.biz")
                        flgRecordLock = objLockBizLogicVB.deleteRecordLock(vntIncidentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        objLockBizLogicVB = Nothing
                    End If
                    objLockBizLogicVB = CreateObject("BeldaLia.biz")
                    flgGetRecordLock = objLockBizLogicVB.getRecordLock(vntIncidentID, strAgent, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    objLockBizLogicVB = Nothing
                    ' When getRecordLock fails, the record is handled like one held by someone
                    ' else, with the generic localized lock message. On success, the ID becomes
                    ' the session's current lock.
                    If flgGetRecordLock = False Then
                        Session.Remove("RecordLockRequisitionID")
                        Session.Add("RecordLockRequisitionID", vntIncidentID)
                        LockIncident()
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Requisition is currently locked. You will not be able to make any changes.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Else
                        Session.Remove("RecordLockRequisitionID")
                        Session.Add("RecordLockRequisitionID", vntIncidentID)
                    End If
                End If
            End If
            ' The approval flag is removed before redirecting, so coming back to this page does
            ' not redirect again.
            If Not IsNothing(Session("RequisitionApprovalRedirect")) Then
                If Session("RequisitionApprovalRedirect") = "True" Then
                    Session.Remove("RequisitionApprovalRedirect")
                    Response.Redirect("RequisitionApprovals.aspx")
                End If
            End If
            objBizLogicVB = CreateObject("BeldaLia.biz")
            ' One row is fetched by ID. If none matches, reading its fields raises an ADO error,
            ' which goes to ErrorHandler when tracing is off.
            ADORecordset = objBizLogicVB.EAGet("Requisition", "*", "RequisitionID = " & vntIncidentID, 1, "RequisitionID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            IncidentID.Text = vntIncidentID
            IncidentLabel.Text = "Requisition " & vntIncidentID
            If Not IsDBNull(ADORecordset.Fields("FirstName").Value) Then FirstName.Text = ADORecordset.Fields("FirstName").Value
            ' Lists show stored values by overwriting the text of their first, blank item rather
            ' than by selecting a matching entry. This way the stored value appears even when it
            ' is no longer among the list's choices.
            If Not IsDBNull(ADORecordset.Fields("AssignedTo").Value) Then AssignedTo.Items(0).Text = ADORecordset.Fields("AssignedTo").Value
            If Not IsDBNull(ADORecordset.Fields("StatusReason").Value) Then StatusReason.Items(0).Text = ADORecordset.Fields("StatusReason").Value
            If Not IsDBNull(ADORecordset.Fields("ApprovalStatus").Value) Then ApprovalStatus.Items(0).Text = ADORecordset.Fields("ApprovalStatus").Value
            If Not IsDBNull(ADORecordset.Fields("Impact").Value) Then Impact.Items(0).Text = ADORecordset.Fields("Impact").Value
            If Not IsDBNull(ADORecordset.Fields("Urgency").Value) Then Urgency.Items(0).Text = ADORecordset.Fields("Urgency").Value
            If Not IsDBNull(ADORecordset.Fields("VendorSLA").Value) Then VendorSLA.Items(0).Text = ADORecordset.Fields("VendorSLA").Value
            If Not IsDBNull(ADORecordset.Fields("LastName").Value) Then LastName.Text = ADORecordset.Fields("LastName").Value
            If Not IsDBNull(ADORecordset.Fields("VendorName").Value) Then VendorName.Text = ADORecordset.Fields("VendorName").Value
            If Not IsDBNull(ADORecordset.Fields("Ticket").Value) Then Ticket.Text = ADORecordset.Fields("Ticket").Value
            If Not IsDBNull(ADORecordset.Fields("VendorContact").Value) Then VendorContact.Text = ADORecordset.Fields("VendorContact").Value
            If Not IsDBNull(ADORecordset.Fields("VendorEmail").Value) Then VendorEmail.Text = ADORecordset.Fields("VendorEmail").Value
            If Not IsDBNull(ADORecordset.Fields("VendorPhone").Value) Then VendorPhone.Text = ADORecordset.Fields("VendorPhone").Value
            If Not IsDBNull(ADORecordset.Fields("AssignedDate").Value) Then AssignedDate.Text = ADORecordset.Fields("AssignedDate").Value
            If Not IsDBNull(ADORecordset.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = ADORecordset.Fields("LastModifiedBy").Value
            If Not IsDBNull(ADORecordset.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = ADORecordset.Fields("LastModifiedDate").Value
            If Not IsDBNull(ADORecordset.Fields("ContactPhone").Value) Then Phone.Text = ADORecordset.Fields("ContactPhone").Value
            If Not IsDBNull(ADORecordset.Fields("ContactEMail").Value) Then EMail.Text = ADORecordset.Fields("ContactEmail").Value
            If Not IsDBNull(ADORecordset.Fields("Address").Value) Then Address.Text = ADORecordset.Fields("Address").Value
            If Not IsDBNull(ADORecordset.Fields("City").Value) Then City.Text = ADORecordset.Fields("City").Value
            If Not IsDBNull(ADORecordset.Fields("CreateDate").Value) Then CreateDate.Text = ADORecordset.Fields("CreateDate").Value
            If Not IsDBNull(ADORecordset.Fields("CompletionDate").Value) Then CompletionDate.Text = ADORecordset.Fields("CompletionDate").Value
            ' ContactID shows the stored contact in its first item and selects it. The asset
            ' lookup near the end reads this selection through SelectedItem.Value.
            If Not IsDBNull(ADORecordset.Fields("ContactID").Value) Then ContactID.Items(0).Text = ADORecordset.Fields("ContactID").Value : ContactID.SelectedIndex = 0
            ' The stored RequisitionID also refreshes the heading and the CurrentRequisitionID
            ' session value.
            If Not IsDBNull(ADORecordset.Fields("RequisitionID").Value) Then IncidentID.Text = ADORecordset.Fields("RequisitionID").Value : IncidentLabel.Text = "Requisition " & ADORecordset.Fields("RequisitionID").Value : Session.Remove("CurrentRequisitionID") : Session.Add("CurrentRequisitionID", ADORecordset.Fields("RequisitionID").Value)
            ' This second pass on AssignedDate overrides the text set above and shows a stored
            ' 1900-01-01 as an empty box.
            If Not IsDBNull(ADORecordset.Fields("AssignedDate").Value) Then
                If ADORecordset.Fields("AssignedDate").Value = "1900-01-01" Then
                    AssignedDate.Text = ""
                Else
                    AssignedDate.Text = ADORecordset.Fields("AssignedDate").Value
                End If
            End If
            ' State, Priority and Status take both text and value from the record and are selected
            ' explicitly.
            If Not IsDBNull(ADORecordset.Fields("State").Value) Then State.Items(0).Text = ADORecordset.Fields("State").Value : State.Items(0).Value = ADORecordset.Fields("State").Value : State.SelectedIndex = 0
            If Not IsDBNull(ADORecordset.Fields("Zip").Value) Then Zip.Text = ADORecordset.Fields("Zip").Value
            If Not IsDBNull(ADORecordset.Fields("Submitter").Value) Then Submitter.Text = ADORecordset.Fields("Submitter").Value
            If Not IsDBNull(ADORecordset.Fields("Summary").Value) Then Summary.Text = ADORecordset.Fields("Summary").Value
            If Not IsDBNull(ADORecordset.Fields("Priority").Value) Then Priority.Items(0).Text = ADORecordset.Fields("Priority").Value : Priority.Items(0).Value = ADORecordset.Fields("Priority").Value : Priority.SelectedIndex = 0
            If Not IsDBNull(ADORecordset.Fields("Status").Value) Then Status.Items(0).Text = ADORecordset.Fields("Status").Value : Status.Items(0).Value = ADORecordset.Fields("Status").Value : Status.SelectedIndex = 0
            If Not IsDBNull(ADORecordset.Fields("Manager").Value) Then Manager.Items(0).Text = ADORecordset.Fields("Manager").Value
            If Not IsDBNull(ADORecordset.Fields("AssignedToGroup").Value) Then AssignedToGroup.Items(0).Text = ADORecordset.Fields("AssignedToGroup").Value
            If Not IsDBNull(ADORecordset.Fields("AssignedTo").Value) Then AssignedTo.Items(0).Text = ADORecordset.Fields("AssignedTo").Value
            If Not IsDBNull(ADORecordset.Fields("ServiceType").Value) Then ServiceType.Items(0).Text = ADORecordset.Fields("ServiceType").Value
            ' When a product is stored, the list becomes that product, then a blank, then every
            ' allowed product. The stored product therefore sits at index 0, and SelectedItem
            ' returns it for the dependent lists below. Example: stored Laptop with choices Desk
            ' and Laptop gives "Laptop", " ", "Desk", "Laptop".
            If Not IsDBNull(ADORecordset.Fields("Product").Value) Then
                Product.Items.Clear()
                Product.Items.Add(ADORecordset.Fields("Product").Value)
                Product.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                ProductsADORecordset = objBizLogicVB.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not ProductsADORecordset.EOF Then
                    ProductsADORecordset.MoveFirst()
                End If
                Do While Not ProductsADORecordset.EOF
                    If Not IsDBNull(ProductsADORecordset.Fields("Product").Value) Then
                        Product.Items.Add(ProductsADORecordset.Fields("Product").Value)
                    End If
                    ProductsADORecordset.MoveNext()
                Loop
                ProductsADORecordset.Close()
                objBizLogicVB = Nothing
                If Not IsDBNull(ADORecordset.Fields("Product").Value) Then
                    Product.Items(0).Value = ADORecordset.Fields("Product").Value
                End If
            Else
                Product.Items.Add(" ")
            End If
            ' Versions are loaded only when a version is stored and a real product is selected.
            ' The product name has its quotes doubled, and the stored version goes first, as with
            ' products.
            If Not IsDBNull(ADORecordset.Fields("Version").Value) And Product.SelectedItem.Text <> " " Then
                Dim ProductName As String
                ProductName = Replace(Product.SelectedItem.Text, "'", "''")
                Version.Items.Clear()
                Version.Items.Add(ADORecordset.Fields("Version").Value)
                Version.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                VersionADORecordset = objBizLogicVB.getVersionList("Requisition", ProductName, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not VersionADORecordset.EOF Then
                    VersionADORecordset.MoveFirst()
                End If
                Do While Not VersionADORecordset.EOF
                    If Not IsDBNull(VersionADORecordset.Fields("Version").Value) Then
                        Version.Items.Add(VersionADORecordset.Fields("Version").Value)
                    End If
                    VersionADORecordset.MoveNext()
                Loop
                VersionADORecordset.Close()
                objBizLogicVB = Nothing
            Else
                Version.Items.Add(" ")
            End If
            ' Platforms need both a product and a version. The five-slot criteria array carries
            ' the product and version in slots 0 and 1, left as Nothing when the value is a single
            ' space, and a single space in slots 2 and 3.
            If Not IsDBNull(ADORecordset.Fields("Platform").Value) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " Then
                Platform.Items.Clear()
                Platform.Items.Add(ADORecordset.Fields("Platform").Value)
                Platform.Items.Add(" ")
                PlatformArray = New Object(4) {}
                If Not Product.SelectedItem.Value = " " Then PlatformArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                If Not Version.SelectedItem.Value = " " Then PlatformArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                PlatformArray(2) = " "
                PlatformArray(3) = " "
                objBizLogicVB = CreateObject("BeldaLia.biz")
                PlatformADORecordset = objBizLogicVB.getPlatformList("Requisition", PlatformArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not PlatformADORecordset.EOF Then
                    PlatformADORecordset.MoveFirst()
                End If
                Do While Not PlatformADORecordset.EOF
                    If Not IsDBNull(PlatformADORecordset.Fields("Platform").Value) Then
                        Platform.Items.Add(PlatformADORecordset.Fields("Platform").Value)
                    End If
                    PlatformADORecordset.MoveNext()
                Loop
                PlatformADORecordset.Close()
                objBizLogicVB = Nothing
            Else
                Platform.Items.Add(" ")
            End If
            ' The database list needs a product, version and platform. Its criteria array holds
            ' the three quote-doubled names and an empty fourth slot.
            If Not IsDBNull(ADORecordset.Fields("DB").Value) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> "  " And Platform.SelectedItem.Text <> " " Then
                Database.Items.Clear()
                Database.Items.Add(ADORecordset.Fields("DB").Value)
                Database.Items.Add(" ")
                DatabaseArray = New Object(4) {}
                DatabaseArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                DatabaseArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                DatabaseArray(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                ' GroupsAdded records that this pass reached the database step, so the second
                ' categorization pass below does not append assignment groups again.
                GroupsAdded = True
                DatabaseArray(3) = ""
                objBizLogicVB = CreateObject("BeldaLia.biz")
                DatabaseADORecordset = objBizLogicVB.getDatabaseList("Requisition", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not DatabaseADORecordset.EOF Then
                    DatabaseADORecordset.MoveFirst()
                End If
                Do While Not DatabaseADORecordset.EOF
                    If Not IsDBNull(DatabaseADORecordset.Fields("DB").Value) Then
                        Database.Items.Add(DatabaseADORecordset.Fields("DB").Value)
                    End If
                    DatabaseADORecordset.MoveNext()
                Loop
                DatabaseADORecordset.Close()
                objBizLogicVB = Nothing
                ' With group assignments enabled, the groups tied to this product, version and
                ' platform are appended to AssignedToGroup after another blank. These values are
                ' passed without doubling quotes.
                If Session("GroupAssignments") = "Enabled" Then
                    DatabaseArray(0) = Product.SelectedItem.Value
                    DatabaseArray(1) = Version.SelectedItem.Value
                    DatabaseArray(2) = Platform.SelectedItem.Value
                    DatabaseArray(3) = ""
                    objBizLogicVB = CreateObject("BeldaLia.biz")
                    GroupADORecordset = objBizLogicVB.getAssignToGroup("Requisition", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    AssignedToGroup.Items.Add(" ")
                    Do While Not GroupADORecordset.EOF
                        If Not IsDBNull(GroupADORecordset.Fields("GroupName").Value) Then
                            AssignedToGroup.Items.Add(GroupADORecordset.Fields("GroupName").Value)
                        End If
                        GroupADORecordset.MoveNext()
                    Loop
                    GroupADORecordset.Close()
                    objBizLogicVB = Nothing
                End If
            Else
                Database.Items.Add(" ")
            End If
            Dim Company As String
            Company = ""
            ' The company list is rebuilt as the stored company, then an empty item, then all
            ' companies. The stored company sits at index 0 and also appears again in the full
            ' list. The empty item here is "" rather than a single space, and the Trim checks
            ' below treat it as blank.
            CompanyDropDownList.Items.Clear()
            If Not IsDBNull(ADORecordset.Fields("CompanyName").Value) Then CompanyDropDownList.Items.Add(New ListItem(ADORecordset.Fields("CompanyName").Value, ADORecordset.Fields("CompanyName").Value))
            CompanyDropDownList.Items.Add(New ListItem("", ""))
            objBizLogicVB = CreateObject("BeldaLia.biz")
            CompanyADORecordset = objBizLogicVB.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not CompanyADORecordset.EOF Then
                Do While Not CompanyADORecordset.EOF
                    CompanyDropDownList.Items.Add(New ListItem(CompanyADORecordset.Fields("CompanyName").Value, CompanyADORecordset.Fields("CompanyName").Value))
                    CompanyADORecordset.MoveNext()
                Loop
            End If
            CompanyADORecordset.Close()
            objBizLogicVB = Nothing
            BusinessUnit.Items.Clear()
            If Not IsDBNull(ADORecordset.Fields("BusinessUnit").Value) Then BusinessUnit.Items.Add(New ListItem(ADORecordset.Fields("BusinessUnit").Value, ADORecordset.Fields("BusinessUnit").Value))
            BusinessUnit.Items.Add(New ListItem("", ""))
            ' Company becomes a growing filter for the cascade. Business units follow the company,
            ' sites follow the company and unit, organizations add the site, and departments add
            ' the organization. With a blank company, the first filter matches units whose
            ' CompanyID is 0 or null. Example: company Main and unit East filter sites by
            ' "CompanyName = 'Main' And BusinessUnitName = 'East'".
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                    Company = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    Company = "(CompanyID = 0 or CompanyID Is Null) "
                End If
                objBizLogicVB = CreateObject("BeldaLia.biz")
                BusinessUnitADORecordset = objBizLogicVB.EAGet("BusinessUnit", "BusinessUnitName", Company, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not BusinessUnitADORecordset.EOF Then
                    Do While Not BusinessUnitADORecordset.EOF
                        If Not IsDBNull(BusinessUnitADORecordset.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(BusinessUnitADORecordset.Fields("BusinessUnitName").Value, BusinessUnitADORecordset.Fields("BusinessUnitName").Value))
                        End If
                        BusinessUnitADORecordset.MoveNext()
                    Loop
                End If
                BusinessUnitADORecordset.Close()
                objBizLogicVB = Nothing
            End If
            SiteDropDownList.Items.Clear()
            If Not IsDBNull(ADORecordset.Fields("Site").Value) Then SiteDropDownList.Items.Add(New ListItem(ADORecordset.Fields("Site").Value, ADORecordset.Fields("Site").Value))
            SiteDropDownList.Items.Add(New ListItem("", ""))
            ' Each level reads the item at index 0, either the stored value or the empty item,
            ' because a freshly rebuilt drop-down list selects its first item.
            If Not IsNothing(BusinessUnit.SelectedItem) Then
                If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                    If Len(Company) = 0 Then
                        Company = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        Company = Company & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBizLogicVB = CreateObject("BeldaLia.biz")
                SiteADORecordset = objBizLogicVB.EAGet("Site", "SiteName", Company, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not SiteADORecordset.EOF Then
                    Do While Not SiteADORecordset.EOF
                        If Not IsDBNull(SiteADORecordset.Fields("SiteName").Value) And Not IsDBNull(SiteADORecordset.Fields("SiteName").Value) Then
                            SiteDropDownList.Items.Add(New ListItem(SiteADORecordset.Fields("SiteName").Value, SiteADORecordset.Fields("SiteName").Value))
                        End If
                        SiteADORecordset.MoveNext()
                    Loop
                End If
                SiteADORecordset.Close()
                objBizLogicVB = Nothing
            End If
            Organization.Items.Clear()
            If Not IsDBNull(ADORecordset.Fields("Organization").Value) Then Organization.Items.Add(New ListItem(ADORecordset.Fields("Organization").Value, ADORecordset.Fields("Organization").Value))
            Organization.Items.Add(New ListItem("", ""))
            If Not IsNothing(SiteDropDownList.SelectedItem) Then
                If Not Trim(SiteDropDownList.SelectedItem.Text) = "" Then
                    If Len(Company) = 0 Then
                        Company = " SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                    Else
                        Company = Company & " And SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBizLogicVB = CreateObject("BeldaLia.biz")
                OrganizationADORecordset = objBizLogicVB.EAGet("Organization", "OrganizationName", Company, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not OrganizationADORecordset.EOF Then
                    Do While Not OrganizationADORecordset.EOF
                        If Not IsDBNull(OrganizationADORecordset.Fields("OrganizationName").Value) Then
                            Organization.Items.Add(New ListItem(OrganizationADORecordset.Fields("OrganizationName").Value, OrganizationADORecordset.Fields("OrganizationName").Value))
                        End If
                        OrganizationADORecordset.MoveNext()
                    Loop
                End If
                OrganizationADORecordset.Close()
                objBizLogicVB = Nothing
            End If
            Department.Items.Clear()
            If Not IsDBNull(ADORecordset.Fields("Department").Value) Then Department.Items.Add(New ListItem(ADORecordset.Fields("Department").Value, ADORecordset.Fields("Department").Value))
            Department.Items.Add(New ListItem("", ""))
            If Not IsNothing(Organization.SelectedItem) Then
                If Not Trim(Organization.SelectedItem.Text) = "" Then
                    If Len(Company) = 0 Then
                        Company = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        Company = Company & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                objBizLogicVB = CreateObject("BeldaLia.biz")
                DepartmentADORecordset = objBizLogicVB.EAGet("Department", "DepartmentName", Company, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not DepartmentADORecordset.EOF Then
                    Do While Not DepartmentADORecordset.EOF
                        If Not IsDBNull(DepartmentADORecordset.Fields("DepartmentName").Value) Then
                            Department.Items.Add(New ListItem(DepartmentADORecordset.Fields("DepartmentName").Value, DepartmentADORecordset.Fields("DepartmentName").Value))
                        End If
                        DepartmentADORecordset.MoveNext()
                    Loop
                End If
                DepartmentADORecordset.Close()
                objBizLogicVB = Nothing
            End If
            ' Without Modify permission the save button is disabled. The same check runs again
            ' after the lists are built.
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Requisition") <> True Then
                SaveIncident.Enabled = False
            End If
            ' The product list is built a second time. It keeps the currently selected product
            ' first, then a blank, then the products allowed for the selected company.
            Dim CurrentProduct As String
            If Not IsNothing(Product.SelectedItem) Then
                CurrentProduct = Product.SelectedItem.Text
            End If
            Product.Items.Clear()
            Product.Items.Add(CurrentProduct)
            Product.Items.Add(" ")
            Dim Category As String
            Category = ""
            objBizLogicVB = CreateObject("BeldaLia.biz")
            ' When a group is selected, AssignedTo is narrowed to Available agents in that group,
            ' at most 200. The query joins GroupMembers, Groups and Agents on their IDs. The
            ' current agent is kept first and not repeated, and a trailing blank follows. Example:
            ' current a1 with members a1 and b2 gives "a1", "b2", " ".
            If Not AssignedToGroup.SelectedItem.Value = "" Then
                If Not IsDBNull(ADORecordset.Fields("AssignedTo").Value) Then AssignedTo.Items(0).Text = ADORecordset.Fields("AssignedTo").Value Else AssignedTo.Items(0).Text = " "
                objBizLogicVB = CreateObject("BeldaLia.biz")
                AgentADORecordset = objBizLogicVB.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Dim CurrentAgent As String
                CurrentAgent = AssignedTo.Items(0).Text
                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(CurrentAgent)
                Do While Not AgentADORecordset.EOF
                    If Not IsDBNull(AgentADORecordset.Fields("AgentID")) Then
                        If AgentADORecordset.Fields("AgentID").Value <> CurrentAgent Then
                            AssignedTo.Items.Add(AgentADORecordset.Fields("AgentID").Value)
                        End If
                    End If
                    AgentADORecordset.MoveNext()
                Loop
                AgentADORecordset.Close()
                objBizLogicVB = Nothing
                AssignedTo.Items.Add(" ")
                AssignedTo.Items(0).Text = CurrentAgent
            End If
            objBizLogicVB = CreateObject("BeldaLia.biz")
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                    ' With a company chosen, products tied to that company are allowed in addition
                    ' to those with no company or with one of the agent's groups.
                    CategorizationsADORecordset = objBizLogicVB.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or Company is NULL or Company = '') Or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                Else
                    CategorizationsADORecordset = objBizLogicVB.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' Group by GroupID)))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                End If
            Else
                CategorizationsADORecordset = objBizLogicVB.EAGet("Categorizations", "Product", "(EAModule='Requisition' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "' Group by GroupID)))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Not CategorizationsADORecordset.EOF Then
                CategorizationsADORecordset.MoveFirst()
            End If
            ' Category holds the previous product name, so a product repeated in consecutive rows
            ' is added once. With the rows sorted by product, A, A, B gives A and B.
            Do While Not CategorizationsADORecordset.EOF
                If Not IsDBNull(CategorizationsADORecordset.Fields("Product").Value) Then
                    If Category <> CategorizationsADORecordset.Fields("Product").Value Then
                        Product.Items.Add(CategorizationsADORecordset.Fields("Product").Value)
                    End If
                    Category = CategorizationsADORecordset.Fields("Product").Value
                End If
                CategorizationsADORecordset.MoveNext()
            Loop
            CategorizationsADORecordset.Close()
            objBizLogicVB = Nothing
            ' Versions, platforms and databases are rebuilt from the new product list in the same
            ' way as in the first pass, but here the names are passed without doubling quotes.
            If Not IsDBNull(ADORecordset.Fields("Version").Value) And Product.SelectedItem.Text <> " " Then
                Dim ProductName As String
                ProductName = Product.SelectedItem.Text
                Version.Items.Clear()
                Version.Items.Add(ADORecordset.Fields("Version").Value)
                Version.Items.Add(" ")
                objBizLogicVB = CreateObject("BeldaLia.biz")
                VersionADORecordset = objBizLogicVB.getVersionList("Requisition", ProductName, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not VersionADORecordset.EOF Then
                    VersionADORecordset.MoveFirst()
                End If
                Do While Not VersionADORecordset.EOF
                    If Not IsDBNull(VersionADORecordset.Fields("Version").Value) Then
                        Version.Items.Add(VersionADORecordset.Fields("Version").Value)
                    End If
                    VersionADORecordset.MoveNext()
                Loop
                VersionADORecordset.Close()
                objBizLogicVB = Nothing
            Else
                Version.Items.Add(" ")
            End If
            If IsDBNull(ADORecordset.Fields("Platform").Value) = False And Not Product.SelectedItem.Text = " " And Not Version.SelectedItem.Text = " " Then
                Platform.Items.Clear()
                Platform.Items.Add(ADORecordset.Fields("Platform").Value)
                Platform.Items.Add(" ")
                ProductArray = New Object(4) {}
                If Not Product.SelectedItem.Value = " " Then ProductArray(0) = Product.SelectedItem.Text
                If Not Version.SelectedItem.Value = " " Then ProductArray(1) = Version.SelectedItem.Text
                ProductArray(2) = " "
                ProductArray(3) = " "
                objBizLogicVB = CreateObject("BeldaLia.biz")
                PlatformADORecordset = objBizLogicVB.getPlatformList("Requisition", ProductArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not PlatformADORecordset.EOF Then
                    PlatformADORecordset.MoveFirst()
                End If
                Do While Not PlatformADORecordset.EOF
                    If Not IsDBNull(PlatformADORecordset.Fields("Platform").Value) Then
                        Platform.Items.Add(PlatformADORecordset.Fields("Platform").Value)
                    End If
                    PlatformADORecordset.MoveNext()
                Loop
                PlatformADORecordset.Close()
                objBizLogicVB = Nothing
            Else
                Platform.Items.Add(" ")
            End If
            If Not IsDBNull(ADORecordset.Fields("DB").Value) And Not Product.SelectedItem.Text = " " And Not Version.SelectedItem.Text = "  " And Not Platform.SelectedItem.Text = " " Then
                Database.Items.Clear()
                Database.Items.Add(ADORecordset.Fields("DB").Value)
                Database.Items.Add(" ")
                DatabaseArray = New Object(4) {}
                DatabaseArray(0) = Product.SelectedItem.Text
                DatabaseArray(1) = Version.SelectedItem.Text
                DatabaseArray(2) = Platform.SelectedItem.Text
                DatabaseArray(3) = ""
                objBizLogicVB = CreateObject("BeldaLia.biz")
                DatabaseADORecordset = objBizLogicVB.getDatabaseList("Requisition", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not DatabaseADORecordset.EOF Then
                    DatabaseADORecordset.MoveFirst()
                End If
                Do While Not DatabaseADORecordset.EOF
                    If Not IsDBNull(DatabaseADORecordset.Fields("DB").Value) Then
                        Database.Items.Add(DatabaseADORecordset.Fields("DB").Value)
                    End If
                    DatabaseADORecordset.MoveNext()
                Loop
                DatabaseADORecordset.Close()
                objBizLogicVB = Nothing
                ' Assignment groups are appended here only when the first pass did not already add
                ' them.
                If Session("GroupAssignments") = "Enabled" And Not GroupsAdded Then
                    DatabaseArray(0) = Product.SelectedItem.Value
                    DatabaseArray(1) = Version.SelectedItem.Value
                    DatabaseArray(2) = Platform.SelectedItem.Value
                    DatabaseArray(3) = ""
                    objBizLogicVB = CreateObject("BeldaLia.biz")
                    GroupADORecordset = objBizLogicVB.getAssignToGroup("Requisition", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    AssignedToGroup.Items.Add(" ")
                    Do While Not GroupADORecordset.EOF
                        If Not IsDBNull(GroupADORecordset.Fields("GroupName").Value) Then
                            AssignedToGroup.Items.Add(GroupADORecordset.Fields("GroupName").Value)
                        End If
                        GroupADORecordset.MoveNext()
                    Loop
                    GroupADORecordset.Close()
                    objBizLogicVB = Nothing
                End If
            Else
                Database.Items.Add(" ")
            End If
            ' Assets are listed for the logged-in contact on contact logins, and otherwise for the
            ' contact selected in ContactID.
            AssetDropDownList.Items.Clear()
            objBizLogicVB = CreateObject("BeldaLia.biz")
            If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
                ContactsADORecordset = objBizLogicVB.getContactAssetList("Owner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ContactsADORecordset = objBizLogicVB.getContactAssetList("Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            If Not ContactsADORecordset.EOF Then
                ContactsADORecordset.MoveFirst()
            End If
            Do While Not ContactsADORecordset.EOF
                If Not IsDBNull(ContactsADORecordset.Fields("Asset").Value) Then
                    AssetDropDownList.Items.Add(ContactsADORecordset.Fields("Asset").Value)
                End If
                ContactsADORecordset.MoveNext()
            Loop
            ContactsADORecordset.Close()
            objBizLogicVB = Nothing
            ' The requisition recordset is closed only after every field it supplies has been
            ' read.
            ADORecordset.Close()
            objBizLogicVB = Nothing
            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Requisition") <> True Then
                SaveIncident.Enabled = False
            End If
            ' On a loaded record the save button shows the localized Modify caption, and the
            ' delete and print buttons are enabled.
            SaveIncident.Text = Application.Item(Session("Language") & " Modify")
            DeleteRequisition.Enabled = True
            PrintRequisition.Enabled = True
            ' Compared in the session language: Translate sets the caption from the same key.
            If CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge") Then
                CreateKB.Enabled = True
            End If
            objBizLogicVB = CreateObject("BizClass.NET")
            ' The counts use the ID in RecordLockRequisitionID, which the lock step above has just
            ' set for positive IDs. Each count label turns dark blue and bold only when at least
            ' one row exists. It reads, for example, "1" plus the localized singular word or "3"
            ' plus the plural word. With no rows, the label keeps its existing text.
            ds = objBizLogicVB.EAGet("RequisitionWorkLog", "RequisitionID", "RequisitionID = " & Session("RecordLockRequisitionID"), 999, "RequisitionID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            WorklogCount = ds.Tables(0).Rows.Count
            If ds.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = Color.DarkBlue
                Worklogs.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
                Else
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
                End If
            End If
            ds.Dispose()
            objBizLogicVB = Nothing
            objBizLogicVB = CreateObject("BizClass.NET")
            ds = objBizLogicVB.EAGet("Attachments", "EAModuleID", "EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attach.ForeColor = Color.DarkBlue
                Attach.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attach.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attach.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            objBizLogicVB = Nothing
            objBizLogicVB = CreateObject("BizClass.NET")
            ' The approval count is shown on the Resolution control.
            ds = objBizLogicVB.EAGet("Approval", "ApprovalID", "EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Resolution.ForeColor = Color.DarkBlue
                Resolution.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Resolution.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
                Else
                    Resolution.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
                End If
            End If
            ds.Dispose()
            objBizLogicVB = Nothing
            objBizLogicVB = CreateObject("BizClass.NET")
            ' Purchase orders linked to this requisition are counted on ImpactedAreas, using the
            ' same filter the delete handler uses to find them.
            ds = objBizLogicVB.EAGet("PurchaseOrder", "PurchaseOrderID", "EAModule = 'Requisition' and RequisitionID = " & Session("RecordLockRequisitionID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " P.O.")
                Else
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " P.O.'s")
                End If
            End If
            ds.Dispose()
            objBizLogicVB = Nothing
            objBizLogicVB = CreateObject("BizClass.NET")
            ' Associations are counted where the requisition is on either side of the link,
            ' matching the rows the delete handler removes.
            ds = objBizLogicVB.EAGet("Association", "AssociationID", "(EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID") & ") or (AssociatedEAModule = 'Requisition' and AssociatedEAModuleID = " & Session("RecordLockRequisitionID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                IncidentAssociations.ForeColor = Color.DarkBlue
                IncidentAssociations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    IncidentAssociations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    IncidentAssociations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            objBizLogicVB = Nothing
        End If
        ' SetLoginView runs on every request, after any record load.
        SetLoginView()
        ' The StartNewIncident flag clears the form once, like StartNewRequisition above, and is
        ' reset so the clear does not repeat.
        If Session("StartNewIncident") = "True" Then
            ClearRequisition()
            Session.Remove("StartNewIncident")
            Session.Add("StartNewIncident", "False")
        End If
        ' When the session's RequisitionLocked value is "True", the worklog, attachment,
        ' association, approval and purchase order links are enabled.
        If Not IsNothing(Session("RequisitionLocked")) Then
            If Session("RequisitionLocked") = "True" Then
                Worklogs.Enabled = True
                Attach.Enabled = True
                IncidentAssociations.Enabled = True
                Resolution.Enabled = True
                ImpactedAreas.Enabled = True
            End If
        End If
        ' Values that SaveDirtyData stored before leaving for a lookup page are restored on the
        ' first request. This happens after the record fields are filled, so the restored values
        ' are applied last.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If
        Dim ForceCategorization
        ForceCategorization = Session("ForceCategorization")
        ' Either the ForceCategorization or the ForceCategorizations setting bolds the four tier
        ' labels.
        If ForceCategorization = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If
        If Session("ForceCategorizations") = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If
        ' A contact picked elsewhere is copied into the form once. The first item of ContactID,
        ' State and CompanyDropDownList is selected and its text overwritten, and the flag is then
        ' removed so later requests keep the user's edits.
        If Session("AddContactToRequisition") = True Then
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("SelectedContactID")
            FirstName.Text = Session("SelectedContactFirstName")
            LastName.Text = Session("SelectedContactLastName")
            EMail.Text = Session("SelectedContactEMail")
            Address.Text = Session("SelectedContactAddress")
            Phone.Text = Session("SelectedContactPhone")
            City.Text = Session("SelectedContactCity")
            State.SelectedIndex = 0
            State.SelectedItem.Text = Session("SelectedContactState")
            State.SelectedItem.Value = Session("SelectedContactState")
            CompanyDropDownList.SelectedIndex = 0
            CompanyDropDownList.SelectedItem.Text = Session("SelectedContactCompany")
            Zip.Text = Session("SelectedContactZip")
            Session.Remove("AddContactToRequisition")
        End If
        ' Only sessions whose IsAdmin is True get QuickTicket enabled.
        If Session("IsAdmin") = True Then
            QuickTicket.Enabled = True
        Else
            QuickTicket.Enabled = False
        End If
        ' Keeps the normal path from falling into ErrorHandler.
        Exit Sub
ErrorHandler:
        ' The ThreadAbortException raised by Response.Redirect is not shown, so a redirect from
        ' this method leaves without a message.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

    ''' <summary>
    ''' Turns text into the inside of a VBScript double-quoted literal. Quotes are doubled, and each
    ''' &lt;, &gt;, CR and LF is replaced by closing the literal, concatenating Chr with the
    ''' character's code and reopening it. Example: a&lt;b becomes a" &amp; Chr(60) &amp; "b, so the
    ''' quoted result evaluates to the same text while no angle bracket appears in the page's script
    ''' block. Nothing gives an empty string.
    ''' </summary>
    Private Function VBScriptStringText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        value = Replace(value, """", """""")
        value = Replace(value, "<", """ & Chr(60) & """)
        value = Replace(value, ">", """ & Chr(62) & """)
        value = Replace(value, vbCr, """ & Chr(13) & """)
        value = Replace(value, vbLf, """ & Chr(10) & """)
        Return value
    End Function
End Class
