#Region " Imports "

Imports System
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Web
Imports System.Web.UI.HtmlControls.HtmlGenericControl
Imports Microsoft.VisualBasic
Imports System.Web.HttpApplication
Imports System.Web.HttpApplicationState
Imports System.Web.Caching
Imports System.Web.HttpContext
Imports System.Web.HttpRequest
Imports System.Xml.XmlNode
Imports System.Xml.XmlElement
Imports System.Xml.XmlDocument

#End Region

Partial Public Class RequisitionSearch
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '---first thing check for session id to see if timed out
        '---DO NOT set this to trapping = off, this is the very first thing we do on page load
        '---this session state is used in most all pages so set trapping on and level to 5
        '---if trapping is off
        If Session("Tracing") = "False" Then
            On Error GoTo CatchException
        End If

        '---clear out label that might be filled from savesrchcriteria session from before
        ErrorMessage.Text = ""

        'Sessionstate variable for Screens
        CurrentSession = Request("ASP.NET_SessionID")

        If (Not IsNothing(Session("LCID")) And Session("LCID") <> 0) Then
            Session.LCID = CInt(Session("LCID"))
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        '-----------------------------------------------------------------
        '---check permissions
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Requisition") Then
            '---go back to console and let the console do the permissions checking
            Response.Redirect(Session("ConsolePage"))
        End If

        IncidentID.ToolTip = "Please enter the IncidentID"

        QuickSearch.ToolTip = "Click here to perform the Search"
        SearchButton.ToolTip = "Current Page - Search Requisitions"
        Incident.ToolTip = "Click here to create and update Requisitions"
        AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
        SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
        ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
        SortBy.ToolTip = "Select which field the Search Results will sort by"
        SortByLabel.ToolTip = "Select which field the Search Results will sort by"
        SortOrder.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
        SortByLabel.ToolTip = "Choose which Sort Order you want, A-Z or Z-A, Ascending or Descending."
        PriorityLabel.ToolTip = "Please select the Priority to search for"
        IncidentIDLabel.ToolTip = "Please enter the RequisitionID to search for"
        AssignedToLabel.ToolTip = "Please select the Assigned To Agent to search for"
        ContactLabel.ToolTip = "Please select the Contact to search for"
        AssignedToLabel1.ToolTip = "Please select the Assigned To Group to search for"
        CompanyLabel.ToolTip = "Please select the Company to search for"
        StatusLabel1.ToolTip = "Please select the Status to search for"
        StartDateLabel.ToolTip = "Please select the Start date to search for"
        EndDateLabel.ToolTip = "Please select the End date to search for "
        SDate.ToolTip = "Please select the Start date to search for"
        EDate.ToolTip = "Please select the End date to search for"
        SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
        DataGrid1.ToolTip = "Click on an Requisition ID to go to that Requisition"

        '---------------------------------------------------------------------------------------------------
        'POPULATE ALL DROPDOWN LISTS 

        '---first the Status dropdown list, need to connect to ES database as we do not put Statuses in the 
        'SQL server database at this time.

        Dim RS As ADODB.Recordset = New ADODB.Recordset() 'Create instance of ADO recordset
        Dim objBiz

        Statusdropdownlist.ToolTip = "Please select the Status"

        If Statusdropdownlist.Items.Count() < 1 Then 'If the number of items in Statusdropdownlist is not changed for loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance of business object

            RS = objBiz.getStatusList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

            Statusdropdownlist.Items.Add(" ")

            RS.Sort = "Status Asc"

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("Status").Value) Then Statusdropdownlist.Items.Add(RS.Fields("Status").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If


        '---then the SLA by Priority dropdown list, need to connect to ES database as we do not put Statuses in the 
        'SQL server database at this time.

        If Priority.Items.Count() < 1 Then 'If the number of items in Prioritydropdownlist is not changed for loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance of business object

            RS = objBiz.getPriorityList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

            Priority.Items.Add(" ")

            RS.Sort = "PriorityID Asc"

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("PriorityID").Value) Then Priority.Items.Add(RS.Fields("PriorityID").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If


        '---then the AssignedTo dropdown list, need to connect to eventscript.

        If AssignedTo.Items.Count() < 1 Then 'If the number of items in AssignedTovdropdownlist is not changed for loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance of business object

            RS = objBiz.getAgents(Session("LoginType"), Session("LoginID"), Session.SessionID)

            RS.Sort = "AgentID Asc"

            AssignedTo.Items.Add(" ")

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("AgentID").Value) Then AssignedTo.Items.Add(RS.Fields("AgentID").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If

        '---then the Company dropdown list, need to connect to ES database using SQL GetEA method.
        If CompanyDropDown.Items.Count() < 1 Then
            'If the number of items in Companydropdown is not changed for
            'loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance
            'of business object

            RS = objBiz.getCompanyNameList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)

            RS.Sort = "CompanyName Asc"

            CompanyDropDown.Items.Add(" ")

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("CompanyName").Value) Then CompanyDropDown.Items.Add(RS.Fields("CompanyName").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If


        '---then the ContactName dropdown list, need to connect to ES database using SQL GetEA method.
        If ContactName.Items.Count() < 1 Then 'If the number of items in ContactNamedropdownlist is not changed for loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance of business object

            If Session("LoginType") = "Contact" Then
                RS = objBiz.getSearchcboFindContactName("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                RS = objBiz.getSearchcboFindContactName("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            RS.Sort = "FirstName Asc"

            ContactName.Items.Add(" ")

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("FirstName").Value) And Not IsDBNull(RS.Fields("LastName").Value) Then ContactName.Items.Add(RS.Fields("FirstName").Value & " " & RS.Fields("LastName").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If

        '---then the PreSavedCriteria dropdown list, need to connect to ES database using SQL GetEA method.
        If PreSavedCriteria.Items.Count() < 1 Then 'If the number of items in PreSavedCriteriadropdownlist is not changed for loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance of business object

            RS = objBiz.EAGet("SearchCriteria", "Criteria", ("AgentID = 'Global' or AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"), 999, "Criteria Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            PreSavedCriteria.Items.Add(" ")

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("Criteria").Value) Then PreSavedCriteria.Items.Add(RS.Fields("Criteria").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If

        '---then the AssignToGroup dropdown list, need to connect to ES database using SQL GetEA method.
        If AssignToGroup.Items.Count() < 1 Then 'If the number of items in AssignToGroupdropdownlist is not changed for loop restart again
            objBiz = CreateObject("EasyAccess.biz") 'Create instance of business object

            RS = objBiz.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            RS.Sort = "GroupName Asc"

            AssignToGroup.Items.Add(" ")

            If Not RS.EOF Then RS.MoveFirst()
            While Not RS.EOF
                If Not IsDBNull(RS.Fields("GroupName").Value) Then AssignToGroup.Items.Add(RS.Fields("GroupName").Value)
                RS.MoveNext()
            End While

            RS.Close()
            objBiz = Nothing
        End If

        '---setup the sortby dropdownlist
        If SortBy.Items.Count() < 1 Then
            SortBy.Items.Add("AssignedTo")
            SortBy.Items.Add("AssignedToGroup")
            SortBy.Items.Add("ContactID")
            SortBy.Items.Add("ContactPhone")
            SortBy.Items.Add("CompanyName")
            SortBy.Items.Add("RequisitionID")
            SortBy.Items.Add("Priority")
            SortBy.Items.Add("StartDate")
            SortBy.Items.Add("Status")
            SortBy.SelectedIndex = 5

            SortOrder.Items.Add("Descending")
            SortOrder.Items.Add("Ascending")
            SortOrder.SelectedIndex = 0
        End If

        '---clear session state of page on first load only as the page does a postback.
        If Not Page.IsPostBack Then
            Session.Remove("RequisitionSearchDatagridPage")
        End If

        '--- we need to translate the entire page
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        If Session("MyRequisitionsRedirect") = "True" Then
            Dim SearchCriteriaString As String

            If Session("LoginType") = "Agent" Then
                SearchCriteriaString = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' "
            Else
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' "
            End If

            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()

            '---set label for datagrid paging
            If Not IsNothing(Session("RequisitionSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = CInt(Session("RequisitionSearchDatagridPage"))
            End If

            '--- For newly ADDed security - Remove the MyPendingRequisitionsRedirect variable
            Session.Remove("MyPendingRequisitionsRedirect")
            Session.Add("MyPendingRequisitionsRedirect", "False")

            Session.Remove("gbl_RequisitionIncidentSearchCriteriaString")
            Session.Add("gbl_RequisitionSearchCriteriaString", SearchCriteriaString)
            Session.Remove("gbl_RequisitionSortByField")
            Session.Add("gbl_RequisitionSortByField", "IncidentID")
            Session.Remove("gbl_RequisitionSortByOrder")
            Session.Add("gbl_RequisitionSortByOrder", "Desc")
        End If

        '----show my pending requisitions if clicked from the home page
        If Session("MyPendingRequisitionsRedirect") = "True" Then
            Dim SearchCriteriaString As String

            If Session("LoginType") = "Agent" Then
                SearchCriteriaString = "AssignedTo = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Completed' and Status <> 'Rejected')"
            Else
                SearchCriteriaString = "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "' And (Status <> 'Completed' and Status <> 'Rejected')"
            End If

            'If the following code is not written then the data for the datagrid was not
            'cleared properly and took some time to clear.
            DataGrid1.DataSource = Nothing
            DataGrid1.CurrentPageIndex = 0
            DataGrid1.DataBind()

            '---set label for datagrid paging
            If Not IsNothing(Session("RequisitionSearchDatagridPage")) Then
                DataGrid1.CurrentPageIndex = CInt(Session("RequisitionSearchDatagridPage"))
            End If

            '--- For newly ADDed security - Remove the MyRequisitionsRedirect variable

            Session.Remove("MyRequisitionsRedirect")
            Session.Add("MyRequisitionsRedirect", "False")

            Session.Remove("gbl_RequisitionIncidentSearchCriteriaString")
            Session.Add("gbl_RequisitionSearchCriteriaString", SearchCriteriaString)
            Session.Remove("gbl_RequisitionSortByField")
            Session.Add("gbl_RequisitionSortByField", "IncidentID")
            Session.Remove("gbl_RequisitionSortByOrder")
            Session.Add("gbl_RequisitionSortByOrder", "Desc")
        End If


        '--added for the purpose of Security

        Session.Remove("GoneOut")
        Session.Add("GoneOut", "False")
        Session.Remove("InitialLoad")
        Session.Add("InitialLoad", "False")

        '---set the default search criteria if none is stored yet
        If IsNothing(Session("gbl_RequisitionSearchCriteriaString")) Then
            Session.Remove("gbl_RequisitionSearchCriteriaString")
            Session.Add("gbl_RequisitionSearchCriteriaString", "1=2")

            Session.Remove("gbl_RequisitionSortByField")
            Session.Add("gbl_RequisitionSortByField", "IncidentID")
            Session.Remove("gbl_RequisitionSortByOrder")
            Session.Add("gbl_RequisitionSortByOrder", "Desc")
        End If

        PopulateTable()

        '---put datetime stamp on form for latest refresh
        If Not Page.IsPostBack Then
            Session.Remove("RequisitionSearchResultsTimestamp")
            Session.Add("RequisitionSearchResultsTimestamp", Now)
        End If

        '---toggle login view
        SetLoginView()

        '-----------------------------------------------------------------
        Exit Sub

CatchException:
        ErrorMessage.Text = "An error occurred while loading the page. Please try again."
    End Sub

End Class
