' Builds the edit page for one item of the project held in session: it checks the login, fills the
' lookup lists, loads the selected item into the form, and labels the project's related-record
' counts. Every read goes through late-bound data components. EasyAccess.biz returns ADODB
' recordsets, which are walked row by row and then closed. BizClass.NET returns DataSets, which
' are counted or enumerated and then disposed. Session keys carry state between requests: the
' project ID, the item ID, the group IDs, the grid page, the highlighted row and the language.
' Most lists are filled only on a first load, so later steps depend on the lists and selections
' made before them.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Partial Class ProjectItems
    Inherits System.Web.UI.Page


	''' <summary>
	''' Runs in a fixed order: guard checks, then lookup lists, then the record and its cascading
	''' location lists, then the resource lists, grid binding and count labels.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Cleared on every load so that a message from an earlier postback is not shown again.
        ErrorMessage.Text = ""
        ' Stored in a page-level field for use elsewhere in the class.
        CurrentSession = Request.QueryString("ASP.NET_SessionID")

        ' Any request whose session lacks the LoggedIn key goes back to the login page with the
        ' timeout flag set.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If

        ' The compare is late-bound against a string, so an unset Tracing key counts as empty
        ' rather than "False", and the error trap is not installed.
        If Session("Tracing") = "False" Then
            ' When tracing is off, any runtime error from here on jumps to GetOut and ends the
            ' load with the error shown, leaving controls half filled. When tracing is on, errors
            ' surface normally.
            On Error GoTo GetOut
        End If

        ' Contact logins never reach the forms below; they are sent to the page named in their
        ' session instead.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
            Exit Sub
        End If

        ' A missing or zero LCID keeps the session's current locale; otherwise the locale is set
        ' before any numbers or dates below are turned into text.
        If IsNothing(Session("LCID")) = False AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ' Label text comes from an application-level entry keyed by the language name plus a
        ' phrase, followed by the project name.
        ProjectItemsLabel.Text = Application.Item(Session("Language") & " Items for Project") & " " & Session("ProjectName")

        ' Tooltips are set only on a first load.
        If Me.Page.IsPostBack = False Then
            Call LoadToolTips()
        End If

        ' Recordset1 and Obj are reused for every query below, and each block closes or releases
        ' them before the next one reassigns them.
        Dim Recordset1 As New ADODB.Recordset
        Dim Recordset2 As New ADODB.Recordset
        Dim Dataset1 As New DataSet
        Dim Count As Integer
        Dim oStyleRs, bizObject As Object
        Dim Row As DataRow
        Dim Obj As Object
        Dim ProjectItemId, StrProjectItemID As Object

        ' Looks up the project's two group IDs once and caches them in session; the resource list
        ' query below builds its filter from them. If no project row matches, the keys stay unset
        ' and the lookup is tried again on the next load.
        If IsNumeric(Session("RecordLockProjectID")) And IsNothing(Session("RecordLockProjectPlayersID")) Then
            Obj = CreateObject("EasyAccess.biz")
            ' The arguments are the table, the column list, the filter text and the sort text,
            ' followed by the caller's login type, login ID and session ID.
            Recordset1 = Obj.EAGet("Project", "ProjectPlayersID, SteeringCommitteeID", "ProjectID = " & Session("RecordLockProjectID"), 1, "ProjectID Asc ", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                'get the record lock for project steering committee and players
                Session.Remove("RecordLockProjectPlayersID")
                ' Remove before Add keeps a single entry per key.
                Session.Add("RecordLockProjectPlayersID", Recordset1.Fields("ProjectPlayersID").Value)
                Session.Remove("RecordLockSteeringCommitteeID")
                Session.Add("RecordLockSteeringCommitteeID", Recordset1.Fields("SteeringCommitteeID").Value)
            End If
            Recordset1.Close()
            Obj = Nothing
        End If


        ' "Count < 1 = True" is read as (Count < 1) = True. When the list's items come back from
        ' view state on a postback, it is not empty and the query is skipped.
        If Phase.Items.Count < 1 = True Then
            Phase.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.EAGet("ProjectPhase", "PhaseName, ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 9999, "Sequence Asc ", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    ' Phases are listed in project sequence order, with the phase name as the text
                    ' and its ID as the value.
                    Phase.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("PhaseName").Value, Recordset1.Fields("ProjectPhaseID").Value))
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        ' The first entry is a single space rather than an empty string; later code that tests for
        ' blanks trims the text first.
        If Status.Items.Count < 1 = True Then
            Status.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.getStatusList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    ' Only text is given, so each item's value reads back as the same status text.
                    Status.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("Status").Value))
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        ' Priorities are listed by their PriorityID, which serves as both the text and the value.
        If Priority.Items.Count < 1 = True Then
            Priority.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.getPriorityList("Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    Priority.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("PriorityID").Value))
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        ' Item types are those registered for the Project module.
        If ItemType.Items.Count < 1 = True Then
            ItemType.Items.Add("")
            Obj = CreateObject("EasyAccess.biz")
            ' Unlike the other queries, this call passes only five arguments and sends no login or
            ' session identity.
            Recordset1 = Obj.EAGet("ItemType", "ItemType", "EAModule = 'Project'", 99999, "ItemType Asc")
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    ItemType.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("ItemType").Value))
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        ' On a first load, the ProjectResource block further down clears and refills this list, so
        ' what is added here is replaced.
        If SelectResource.Items.Count < 1 = True Then
            SelectResource.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")
            ' Members of either cached group are listed, so a member of both groups appears twice.
            Recordset1 = Obj.EAGet("GroupMembers", "AgentID", "GroupID = " & Session("RecordLockProjectPlayersID") & " or GroupID = " & Session("RecordLockSteeringCommitteeID"), 99999, "AgentID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                While Recordset1.EOF = False
                    SelectResource.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("AgentID").Value))
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        ' Until a record is loaded, the company value is its CompanyID. Once a record is loaded,
        ' the list is rebuilt below with the names as values, so code that reads
        ' Company.SelectedValue gets an ID or a name depending on that path.
        If Company.Items.Count < 1 = True Then
            Company.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName")
            If Recordset1.EOF = False Then
                While Recordset1.EOF = False

                    ' The blank entry added first has an empty value, so a blank choice posts back
                    ' as an empty string.
                    Company.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("CompanyName").Value, Recordset1.Fields("CompanyID").Value))

                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        ' On a first load, the list is rebuilt with a blank entry of value 0, followed by only
        ' those business units that belong to no company.
        If Me.Page.IsPostBack = False Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0

            Count = 0
            Obj = CreateObject("EasyAccess.biz")
            ' Company 0 and a null company are both treated as unassigned.
            Recordset1 = Obj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc ", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    If IsDBNull(Recordset1.Fields("BusinessUnitName").Value) = False Then
                        ' Count tracks the index of the item just added, which works because item
                        ' 0 is the blank. Rows with a null name are skipped without taking an
                        ' index: for rows A, null, B, A lands at index 1 and B at index 2.
                        Count = Count + 1
                        BusinessUnit.Items.Add(Recordset1.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(Count).Text = Recordset1.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(Count).Value = Recordset1.Fields("BusinessUnitID").Value
                    End If
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
            If BusinessUnit.Items.Count < 1 = True Then
                BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
            End If
        End If

        ' Sites shown on a first load are those tied to neither a business unit nor a company; the
        ' same blank entry of value 0 comes first.
        If Me.Page.IsPostBack = False Then
            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0

            Count = 0
            Obj = CreateObject("EasyAccess.biz")
            ' Both parent IDs must be 0 or null for a site to be listed.
            Recordset1 = Obj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc ", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    If IsDBNull(Recordset1.Fields("SiteName").Value) = False Then
                        Count = Count + 1
                        SiteDropDown.Items.Add(Recordset1.Fields("SiteName").Value)
                        SiteDropDown.Items(Count).Text = Recordset1.Fields("SiteName").Value
                        SiteDropDown.Items(Count).Value = Recordset1.Fields("SiteID").Value
                    End If
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If
        ' This check also runs on postbacks, so the list keeps at least one entry even if view
        ' state brought back no items.
        If SiteDropDown.Items.Count < 1 = True Then
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        ' Organizations listed are those with no site, no business unit and no company.
        If Me.Page.IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            Count = 0
            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    If IsDBNull(Recordset1.Fields("OrganizationName").Value) = False Then
                        Count = Count + 1
                        Organization.Items.Add(Recordset1.Fields("OrganizationName").Value)
                        Organization.Items(Count).Text = Recordset1.Fields("OrganizationName").Value
                        Organization.Items(Count).Value = Recordset1.Fields("OrganizationID").Value
                    End If
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If
        If Organization.Items.Count < 1 = True Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        ' Departments listed are those with all four parent levels (company, business unit, site
        ' and organization) at 0 or null.
        If Me.Page.IsPostBack = False Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0

            Count = 0
            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc ", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
                While Recordset1.EOF = False
                    If IsDBNull(Recordset1.Fields("DepartmentName").Value) = False Then
                        Count = Count + 1
                        Department.Items.Add(Recordset1.Fields("DepartmentName").Value)
                        Department.Items(Count).Text = Recordset1.Fields("DepartmentName").Value
                        Department.Items(Count).Value = Recordset1.Fields("DepartmentID").Value
                    End If
                    Recordset1.MoveNext()
                End While
            End If
            Recordset1.Close()
            Obj = Nothing
        End If

        If Department.Items.Count < 1 = True Then
            Department.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        ' Built from two sources: contacts from one component, then an empty separator, then
        ' agents who are not absent from the other component.
        If AssignedTo.Items.Count < 1 = True Then
            AssignedTo.Items.Add(" ")
            Obj = CreateObject("EasyAccess.biz")

            ' A non-contact login lists every contact; the "1=1" filter matches all rows.
            If Session("LoginType") = "Contact" Then
                Recordset1 = Obj.getContactList("ContactID = '" & Replace(Session("LoginID") & "", "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                Recordset1 = Obj.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' The sort is applied to the recordset already returned, before the cursor is moved to
            ' the first row.
            Recordset1.Sort = "ContactID Asc"
            If Recordset1.EOF = False Then
                Recordset1.MoveFirst()
            End If
            While Recordset1.EOF = False
                AssignedTo.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("ContactID").Value))
                Recordset1.MoveNext()
            End While
            Recordset1.Close()
            Obj = Nothing

            ' This empty entry separates the contact names from the agent names below.
            AssignedTo.Items.Add("")
            Obj = CreateObject("BizClass.NET")
            ' BizClass.NET returns a DataSet instead of a recordset, so its rows are enumerated
            ' from the first table.
            Dataset1 = Obj.EAGet("Agents", "AgentID", "AgentStatus <> 'Absent'", 99999, "AgentID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each Row In Dataset1.Tables(0).Rows
                AssignedTo.Items.Add(Row("AgentID").ToString)
            Next
            Dataset1.Dispose()
            Obj = Nothing
        End If

        ' This check also runs on postbacks, so the list is not left empty.
        If AssignedTo.Items.Count = 0 = True Then
            AssignedTo.Items.Add(" ")
        End If

        ' The ID of the item being edited is taken from session, not from the query string.
        StrProjectItemID = Session("RecordLockProjectItemID")
        ' Under late binding, an empty string or a numeric zero compares equal to Nothing, so
        ' either one counts as "no item" and leaves the form empty. The record is loaded only on a
        ' first load, so a postback does not overwrite the user's edits.
        If Not StrProjectItemID = Nothing And Me.Page.IsPostBack = False Then
            ProjectItemId = CType(StrProjectItemID, String)
            ' The ID is placed into the filter text as is, so it must be numeric text.
            Dim WhereClause = "ProjectItemID = " & StrProjectItemID

            Obj = CreateObject("EasyAccess.biz")
            Recordset1 = Obj.EAGet("ProjectItem", "*", WhereClause, 200, "ProjectItemID", , True, , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset1.EOF = False Then

                ' A non-empty DBID later enables the resource controls and stops Tier1 from taking
                ' the project default.
                DBID.Text = StrProjectItemID

                ' The record's value is written over item 0 instead of selecting a matching entry.
                ' For example, ["", Design, Build] with a stored phase of Build becomes ["Build",
                ' Design, Build] with index 0 selected.
                If IsDBNull(Recordset1.Fields("ProjectPhase").Value) = False Then
                    If Phase.Items.Count < 1 = True Then
                        Phase.Items.Add("")
                    End If
                    Phase.SelectedIndex = 0
                    ' Item 0 was created from text alone, so until its value is set below, its
                    ' value reads back as this phase name.
                    Phase.SelectedItem.Text = Recordset1.Fields("ProjectPhase").Value
                    If IsDBNull(Recordset1.Fields("ProjectPhaseID").Value) = False Then
                        ' When ProjectPhaseID is null, the value is left unset and posts back as
                        ' the phase text.
                        Phase.SelectedItem.Value = Recordset1.Fields("ProjectPhaseID").Value
                    End If
                End If


                If IsDBNull(Recordset1.Fields("ItemName").Value) = False Then
                    Name.Text = Recordset1.Fields("ItemName").Value
                End If

                If IsDBNull(Recordset1.Fields("Sequence").Value) = False Then
                    Sequence.Text = Recordset1.Fields("Sequence").Value
                End If

                If IsDBNull(Recordset1.Fields("Description").Value) = False Then
                    Description.Text = Recordset1.Fields("Description").Value
                End If

                ' The same overwrite of item 0 is applied to Status, ItemType, AssignedTo and
                ' Priority, so each list shows the stored value first, even if that value is
                ' missing from the lookup rows.
                If IsDBNull(Recordset1.Fields("Status").Value) = False Then
                    If Status.Items.Count < 1 = True Then
                        Status.Items.Add("")
                    End If
                    Status.SelectedIndex = 0
                    ' Status has only text, so the posted value becomes this text.
                    Status.SelectedItem.Text = Recordset1.Fields("Status").Value
                End If

                If IsDBNull(Recordset1.Fields("ItemType").Value) = False Then
                    If ItemType.Items.Count < 1 = True Then
                        ItemType.Items.Add("")
                    End If
                    ItemType.SelectedIndex = 0
                    ItemType.SelectedItem.Text = Recordset1.Fields("ItemType").Value
                End If

                ' A stored assignee that is neither a listed contact nor an agent still shows,
                ' because it takes over item 0.
                If IsDBNull(Recordset1.Fields("AssignedTo").Value) = False Then
                    If AssignedTo.Items.Count < 1 = True Then
                        AssignedTo.Items.Add("")
                    End If
                    AssignedTo.SelectedIndex = 0
                    AssignedTo.SelectedItem.Text = Recordset1.Fields("AssignedTo").Value
                End If

                If IsDBNull(Recordset1.Fields("Priority").Value) = False Then
                    If Priority.Items.Count < 1 = True Then
                        Priority.Items.Add("")
                    End If
                    Priority.SelectedIndex = 0
                    Priority.SelectedItem.Text = Recordset1.Fields("Priority").Value
                End If


                ' Numbers and dates are converted to text implicitly, so their format follows the
                ' current culture set from the session locale above.
                If IsDBNull(Recordset1.Fields("ProjectedCost").Value) = False Then
                    ProjectedCost.Text = Recordset1.Fields("ProjectedCost").Value
                End If

                If IsDBNull(Recordset1.Fields("CurrentCost").Value) = False Then
                    CurrentCost.Text = Recordset1.Fields("CurrentCost").Value
                End If

                If IsDBNull(Recordset1.Fields("ActualCost").Value) = False Then
                    ActualCost.Text = Recordset1.Fields("ActualCost").Value
                End If

                If IsDBNull(Recordset1.Fields("PercentageComplete").Value) = False Then
                    PercentageCompleted.Text = Recordset1.Fields("PercentageComplete").Value
                End If

                If IsDBNull(Recordset1.Fields("ProposedStartDate").Value) = False Then
                    ProposedStart.Text = Recordset1.Fields("ProposedStartDate").Value
                End If

                If IsDBNull(Recordset1.Fields("ActualStartDate").Value) = False Then
                    ActualStart.Text = Recordset1.Fields("ActualStartDate").Value
                End If

                If IsDBNull(Recordset1.Fields("ProposedEndDate").Value) = False Then
                    ProposedEnd.Text = Recordset1.Fields("ProposedEndDate").Value
                End If

                If IsDBNull(Recordset1.Fields("ActualEndDate").Value) = False Then
                    ActualEnd.Text = Recordset1.Fields("ActualEndDate").Value
                End If

                If IsDBNull(Recordset1.Fields("Deadline").Value) = False Then
                    Deadline.Text = Recordset1.Fields("Deadline").Value
                End If

                If IsDBNull(Recordset1.Fields("AuditDate").Value) = False Then
                    AuditDate.Text = Recordset1.Fields("AuditDate").Value
                End If

                If IsDBNull(Recordset1.Fields("Tier1").Value) = False Then
                    Tier1.Text = Recordset1.Fields("Tier1").Value
                End If

                If IsDBNull(Recordset1.Fields("Tier2").Value) = False Then
                    Tier2.Text = Recordset1.Fields("Tier2").Value
                End If

                If IsDBNull(Recordset1.Fields("Tier3").Value) = False Then
                    Tier3.Text = Recordset1.Fields("Tier3").Value
                End If

                If IsDBNull(Recordset1.Fields("Tier4").Value) = False Then
                    Tier4.Text = Recordset1.Fields("Tier4").Value
                End If

                ' Null fields leave the textbox as it was, with no clearing step, so only fields
                ' that have values are written.
                If IsDBNull(Recordset1.Fields("ProjectItemCategorizationID").Value) = False Then
                    ProjectItemCategorizationID.Text = Recordset1.Fields("ProjectItemCategorizationID").Value
                End If

                'bind the following fields Company, BusinessUnit, Site, Organization, Department
                'pass the Company string into the next level of structure
                'Pass BusinessUnit, Site into the next level of structure
                'Pass Site as it is entered directly into the row

                Dim comRecordset As New ADODB.Recordset


                ' The company list is rebuilt with names as both text and value. The record's
                ' company comes first, so the list selects it by default.
                Company.Items.Clear()
                If IsDBNull(Recordset1.Fields("Company").Value) = False Then
                    ' This entry lands at index 0, and with no explicit selection the list reports
                    ' it as SelectedItem, which the cascading queries below read.
                    Company.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("Company").Value, Recordset1.Fields("Company").Value))
                End If
                ' This blank entry means the list is never empty, so Company.SelectedItem exists
                ' for the unguarded Trim calls further down.
                Company.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                oStyleRs = CreateObject("EasyAccess.biz")
                ' Every company follows, so the record's company is listed a second time.
                comRecordset = oStyleRs.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                If comRecordset.EOF = False Then
                    While comRecordset.EOF = False
                        Company.Items.Add(New System.Web.UI.WebControls.ListItem(comRecordset.Fields("CompanyName").Value, comRecordset.Fields("CompanyName").Value))
                        comRecordset.MoveNext()
                    End While
                End If
                comRecordset.Close()
                oStyleRs = Nothing

                ' Business units are rebuilt the same way: the stored value, then a blank, then
                ' candidates chosen by the selected company.
                BusinessUnit.Items.Clear()
                If IsDBNull(Recordset1.Fields("BusinessUnit").Value) = False Then
                    BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("BusinessUnit").Value, Recordset1.Fields("BusinessUnit").Value))
                End If
                BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))


                ' A named company lists its units by CompanyName. Single quotes are doubled so a
                ' name with an apostrophe stays inside the SQL literal.
                If IsNothing(Company.SelectedItem) = False AndAlso Trim(Company.SelectedItem.Text) <> "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("BusinessUnitName").Value) = False Then
                                BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("BusinessUnitName").Value, oStyleRs.Fields("BusinessUnitName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If

                ' Exactly one of the two unit queries runs: a record with no company gets the
                ' unassigned units instead.
                If Trim(Company.SelectedItem.Text) = "" Then
                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("BusinessUnitName").Value) = False Then
                                BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("BusinessUnitName").Value, oStyleRs.Fields("BusinessUnitName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If

                ' Site candidates come from up to two queries, which can both run and add to the
                ' same list.
                SiteDropDown.Items.Clear()

                If IsDBNull(Recordset1.Fields("Site").Value) = False Then
                    SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("Site").Value, Recordset1.Fields("Site").Value))
                End If
                SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                ' A named business unit adds that unit's sites.
                If IsNothing(BusinessUnit.SelectedItem) = False AndAlso Trim(BusinessUnit.SelectedItem.Text) <> "" Then

                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("SiteName").Value) = False And IsDBNull(oStyleRs.Fields("SiteName").Value) = False Then
                                SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("SiteName").Value, oStyleRs.Fields("SiteName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If

                ' A named company also adds its sites that have no business unit. For example,
                ' company Acme with unit North lists North's sites followed by Acme's sites with
                ' no unit.
                If IsNothing(Company.SelectedItem) = False AndAlso Trim(Company.SelectedItem.Text) <> "" Then

                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False
                            If IsDBNull(oStyleRs.Fields("SiteName").Value) = False Then
                                SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("SiteName").Value, oStyleRs.Fields("SiteName").Value))
                            End If
                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If


                ' Only when both company and business unit are blank are the fully unassigned
                ' sites listed.
                If (Trim(Company.SelectedItem.Text) = "") And (Trim(BusinessUnit.SelectedItem.Text) = "") Then
                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False
                            If IsDBNull(oStyleRs.Fields("SiteName").Value) = False Then
                                SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("SiteName").Value, oStyleRs.Fields("SiteName").Value))
                            End If
                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If


                ' With a site, the organizations are those of that site. With all three parents
                ' blank, they are the unassigned ones. With a company but no site, neither query
                ' runs and only the stored value and the blank are listed.
                Organization.Items.Clear()
                If IsDBNull(Recordset1.Fields("Organization").Value) = False Then
                    Organization.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("Organization").Value, Recordset1.Fields("Organization").Value))
                End If
                Organization.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                ' Organizations are matched to the site by its name, not its ID.
                If IsNothing(SiteDropDown.SelectedItem) = False AndAlso Trim(SiteDropDown.SelectedItem.Text) <> "" Then

                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(SiteDropDown.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("OrganizationName").Value) = False Then
                                Organization.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("OrganizationName").Value, oStyleRs.Fields("OrganizationName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If

                ' All three parent selections must be blank after trimming.
                If (Trim(Company.SelectedItem.Text) = "") And (Trim(BusinessUnit.SelectedItem.Text) = "") And (Trim(SiteDropDown.SelectedItem.Text) = "") Then

                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("OrganizationName").Value) = False Then
                                Organization.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("OrganizationName").Value, oStyleRs.Fields("OrganizationName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If

                ' Departments follow the same pattern, one level deeper, keyed on the selected
                ' organization.
                Department.Items.Clear()
                If IsDBNull(Recordset1.Fields("Department").Value) = False Then
                    Department.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("Department").Value, Recordset1.Fields("Department").Value))
                End If
                Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                ' A named organization lists its departments by OrganizationName.
                If IsNothing(Organization.SelectedItem) = False AndAlso Trim(Organization.SelectedItem.Text) <> "" Then

                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("DepartmentName").Value) = False Then
                                Department.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("DepartmentName").Value, oStyleRs.Fields("DepartmentName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If


                ' Only when all four parents are blank are the unassigned departments added.
                If (Trim(Company.SelectedItem.Text) = "") And (Trim(BusinessUnit.SelectedItem.Text) = "") And (Trim(SiteDropDown.SelectedItem.Text) = "") And (Trim(Organization.SelectedItem.Text) = "") Then
                    bizObject = CreateObject("EasyAccess.biz")
                    oStyleRs = bizObject.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If oStyleRs.EOF = False Then
                        While oStyleRs.EOF() = False

                            If IsDBNull(oStyleRs.Fields("DepartmentName").Value) = False Then
                                Department.Items.Add(New System.Web.UI.WebControls.ListItem(oStyleRs.Fields("DepartmentName").Value, oStyleRs.Fields("DepartmentName").Value))
                            End If

                            oStyleRs.MoveNext()
                        End While
                    End If
                    oStyleRs.Close()
                    bizObject = Nothing
                End If


            End If
            ' Closes the ProjectItem recordset opened for the load; it is reached whether or not a
            ' row was found.
            Recordset1.Close()
            Obj = Nothing
        End If

        If Not Me.Page.IsPostBack Then ' on a postback the lists keep what the user picked
        ' Resources already on this item are listed after a blank entry.
        ItemResources.Items.Clear()
        ItemResources.Items.Add(" ")

        Obj = CreateObject("EasyAccess.biz")
        ' With no item in session, Val("") gives 0, so the filter becomes ProjectItemID = 0.
        Recordset1 = Obj.EAGet("ProjectItemResource", "AgentID", "ProjectItemID = " & Val(Session("RecordLockProjectItemID") & ""), 99999, "AgentID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset1.EOF = False Then
            While Recordset1.EOF = False
                ItemResources.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("AgentID").Value))
                Recordset1.MoveNext()
            End While
        End If
        Recordset1.Close()
        Obj = Nothing

        ' Project resources list that are not in ProjectItemResources list
        SelectResource.Items.Clear()
        SelectResource.Items.Add(" ")

        Obj = CreateObject("EasyAccess.biz")
        ' A project resource is left out if it is assigned to any item in the project, not only to
        ' this item. ResourceName is aliased to AgentID so the loop reads the same field name as
        ' the other lists.
        Recordset1 = Obj.EAGet("ProjectResource", "ResourceName as AgentID", "ProjectID = " & Session("RecordLockProjectID") & " and ResourceName Not in (Select AgentID from ProjectItemResource where ProjectID = " & Session("RecordLockProjectID") & " )", 9999, "ResourceName Asc ", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recordset1.EOF = False Then
            Recordset1.MoveFirst()
            While Recordset1.EOF = False
                If IsDBNull(Recordset1.Fields("AgentID").Value) = False Then
                    SelectResource.Items.Add(New System.Web.UI.WebControls.ListItem(Recordset1.Fields("AgentID").Value, Recordset1.Fields("AgentID").Value))
                End If
                Recordset1.MoveNext()
            End While


            ' Two entries means the blank plus exactly one resource, and that resource is
            ' preselected.
            If SelectResource.Items.Count = 2 Then
                SelectResource.SelectedIndex = 1
            End If

        End If
        Recordset1.Close()
        Obj = Nothing
        End If

        ' The save button's caption is looked up for the session language on every load.
        SaveProjectItem.Text = Application.Item(Session("Language") & " Modify")

        If Me.Page.IsPostBack = False Then
            ' Called only on a first load, after the lists and record fields above have been
            ' filled.
            RestoreDirtyData()
        End If

        ' The stored page index is applied before binding, so the grid binds the page the user was
        ' on.
        If Not IsNothing(Session("ProjectItemsPageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ProjectItemsPageIndex")
        End If

        ' The highlight below needs bound rows, so binding must happen before it.
        Call BindData1()

        If Not IsNothing(Session("HighlightedProjectItemID")) Then
            ' The stored row index must be within the rows of the bound page, or SelectedItem has
            ' no row to style.
            DataGrid1.SelectedIndex = Session("HighlightedProjectItemID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White

            Delete.Enabled = True
            AddResource.Enabled = True
            SelectResource.Enabled = True
            SelectResourceLabel.Enabled = True
            ItemResources.Enabled = True
            ItemResourceLabel.Enabled = True
        End If
        ' Len gives a number, Trim turns it into text, and the comparison with 0 is numeric, so
        ' any non-empty DBID enables the resource controls, just as a highlighted row does.
        If Trim(Len(DBID.Text)) > 0 Then
            Delete.Enabled = True
            AddResource.Enabled = True
            SelectResource.Enabled = True
            SelectResourceLabel.Enabled = True
            ItemResources.Enabled = True
            ItemResourceLabel.Enabled = True
        End If

        ' A new item, with no DBID, starts from the project's Tier1 value.
        If DBID.Text = "" Then
            Tier1.Text = Session("ProjectTier1")
        End If

        ''Checking whether page is postback before calling translate functions
        If Session("Language") <> "English" And Me.Page.IsPostBack = False Then
            Call Translate()
        End If

        'work log
        If (Not IsNothing(Session("RecordLockProjectID")) And IsNumeric(Session("RecordLockProjectID"))) Then
            ' Each block below counts one kind of record linked to the project, and the label is
            ' changed only when the count is above zero; with none, the label keeps its markup
            ' text.
            Obj = CreateObject("BizClass.NET")
            Dataset1 = Obj.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' One row gives the singular label and two or more give the plural; for example, 3
            ' rows give "3  Worklogs".
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Drawing.Color.DarkBlue
                Worklog.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = Dataset1.Tables(0).Rows.Count & "  Worklog"
                Else
                    Worklog.Text = Dataset1.Tables(0).Rows.Count & "  Worklogs"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If

        'Resource count
        If (Not IsNothing(Session("RecordLockProjectID"))) Then
            Obj = CreateObject("BizClass.NET")
            ' Unlike the worklog block, this one and those after it check only that the project ID
            ' exists, not that it is numeric.
            Dataset1 = Obj.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Resources.ForeColor = Drawing.Color.DarkBlue
                Resources.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Resources.Text = Dataset1.Tables(0).Rows.Count & "  Resource"
                Else
                    Resources.Text = Dataset1.Tables(0).Rows.Count & "  Resources"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If


        'phases count
        If (Not IsNothing(Session("RecordLockProjectID"))) Then
            Obj = CreateObject("BizClass.NET")
            Dataset1 = Obj.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Phases.ForeColor = Drawing.Color.DarkBlue
                Phases.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Phases.Text = Dataset1.Tables(0).Rows.Count & "  Phase"
                Else
                    Phases.Text = Dataset1.Tables(0).Rows.Count & "  Phases"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If

        'Item count
        If (Not IsNothing(Session("RecordLockProjectID"))) Then
            Obj = CreateObject("BizClass.NET")
            Dataset1 = Obj.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Items.ForeColor = Drawing.Color.DarkBlue
                Items.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Items.Text = Dataset1.Tables(0).Rows.Count & "  Item"
                Else
                    Items.Text = Dataset1.Tables(0).Rows.Count & "  Items"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If

        'Attachment count
        If (Not IsNothing(Session("RecordLockProjectID"))) Then

            Obj = CreateObject("BizClass.NET")
            ' Attachments are matched by module name and project ID.
            Dataset1 = Obj.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = Dataset1.Tables(0).Rows.Count & "  Attachment"
                Else
                    Attachments.Text = Dataset1.Tables(0).Rows.Count & "  Attachments"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If

        'Association count
        If (Not IsNothing(Session("RecordLockProjectID"))) Then

            Obj = CreateObject("BizClass.NET")
            ' An association counts whether the project is on its first side or its second side.
            Dataset1 = Obj.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Associations.Text = Dataset1.Tables(0).Rows.Count & "  Association"
                Else
                    Associations.Text = Dataset1.Tables(0).Rows.Count & "  Associations"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If


        'Dependency count
        If (Not IsNothing(Session("RecordLockProjectID"))) Then

            Obj = CreateObject("BizClass.NET")
            ' Only dependencies whose own module is this project are counted.
            Dataset1 = Obj.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", , , , , Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Dataset1.Tables(0).Rows.Count > 0 Then
                Dependencies.ForeColor = Drawing.Color.DarkBlue
                Dependencies.Font.Bold = True
                If Dataset1.Tables(0).Rows.Count = 1 Then
                    Dependencies.Text = Dataset1.Tables(0).Rows.Count & "  Dependency"
                Else
                    Dependencies.Text = Dataset1.Tables(0).Rows.Count & "  Dependencies"
                End If
            End If
            Dataset1.Dispose()
            Obj = Nothing
        End If

' Target of the On Error jump above. Every later step is skipped once an error occurs, including
' the resource lists, grid binding and count labels; the error is shown (a redirect's thread abort
' is no error to show).
GetOut:
        ' Reached both by the error jump and by running through normally. On normal completion
        ' Err.Number is 0, so nothing is shown.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)

	End Sub


End Class
