Imports System
Imports Biz.MiscellaneousUtilities
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Color
Imports System.Threading
Imports System.Globalization.CultureInfo

Partial Public Class Task
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs when the page initializes. It only calls InitializeComponent, and that method has an
    ''' empty body, so nothing is configured here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the task form on each request, in this order: session and permission checks, locale
    ''' and translation, filling of the lookup drop-downs, and then (on the first request only)
    ''' locking and loading the requested task. After that it rebuilds the asset list on every
    ''' request and applies the one-shot session flags for a new task and an added contact. The
    ''' order matters because the record loader writes stored values into the blank first item that
    ''' each list-filling block adds.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Error trapping depends on the session's Tracing value. When it is exactly "False", any
        ' runtime error jumps to err_Renamed at the end of the sub, so the rest of the load is
        ' skipped. When it has any other value, errors are raised normally, which exposes them
        ' while tracing.
        If (Session("Tracing") = "False") Then
            On Error GoTo err_Renamed
        End If

        ' Contact-type logins, including the LDAP variant, are sent back to their console page
        ' instead of seeing this agent form.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Clears any script message left from an earlier request, so a lock or license popup
        ' appears only on the request that produced it.
        ErrorMessage.Text = ""

        ' A missing LoggedIn entry means the session expired or never logged in. The user is sent
        ' to the login page, with a flag that lets it explain the timeout.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Single quotes in the login ID are doubled before it is handed on, matching the quoting
        ' used for every SQL fragment built in this page.
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change")
        ' If StillLoggedIn returns False after the permission check, the user is redirected to the
        ' console page.
        If Not StillLoggedIn() Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A stored LCID of 0 or Nothing leaves the session culture unchanged. Any other value
        ' switches Session.LCID, which changes how dates and numbers such as LastModifiedDate are
        ' formatted in the text boxes.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")
        End If

        ' Tooltips are loaded only on the first request, not on postbacks.
        If Not Page.IsPostBack Then
            LoadToolTip()
        End If

        ' Translation runs only on the first request, and only when the session language is not
        ' English.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        Dim Permitted As Boolean
        Dim QueryString As String
        ' The business objects are late bound through CreateObject, so every method call on objBiz
        ' and obj is resolved at run time, and a wrong name or argument count fails only when that
        ' line runs.
        Dim objBiz As Object
        Dim recordLockID As Object
        Dim l_return As String
        Dim obj As Object
        ' rs first serves the list-filling queries and later holds the single task row, which
        ' stays open until the end of the record-loading block. Every lookup made while that row
        ' is needed goes through rs1, because reusing rs would discard the task fields still being
        ' read.
        Dim rs As New ADODB.Recordset
        Dim rs1 As New ADODB.Recordset

        ' Each lookup list below is filled only while it is empty, so a postback that brings its
        ' items back from view state makes no round trip. Each list starts with a blank item at
        ' index 0. That slot is later overwritten with the record's stored value so it shows as
        ' the default selection.
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                ' The state entry is shown as short name, a dash, then the full name. For example,
                ' short name "NY" and state "New York" give "NY - New York".
                State.Items.Add(rs.Fields("ShortName").Value & " - " & rs.Fields("State").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If SLA.Items.Count < 1 Then
            SLA.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            ' The SLA names offered are those the business object returns for the "Task" module
            ' under the current login.
            rs = objBiz.getSLAShortList("Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                SLA.Items.Add(rs.Fields("SLAName").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getStatusList("Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If
        ' StatusReason gets only the placeholder item here. Its text can be replaced later by the
        ' stored reason when a task is loaded.
        If StatusReason.Items.Count < 1 Then StatusReason.Items.Add(" ")

        If Priority.Items.Count < 1 Then
            Priority.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getPriorityList("Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The priority rows are sorted by PriorityID on the recordset before they are read.
            ' Each ListItem is built from a single value, so its text and value are the same.
            rs.Sort = "PriorityID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                Priority.Items.Add(New ListItem(rs.Fields("PriorityID").Value))
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            ' Lists distinct product names from the categorizations used by the Change module or
            ' by no module. A product is included when its company is empty, or when the company
            ' is the name of a group the login belongs to through GroupMembers. The GROUP BY
            ' clause collapses repeated products to one entry.
            rs = objBiz.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                Product.Items.Add(rs.Fields("Product").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If Risk.Items.Count < 1 Then
            Risk.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            ' Risk, Impact and CompletionType all use the same lookup pattern: rows of a table
            ' whose EAModule is 'Task', ordered by the field itself.
            rs = objBiz.eaget("Risk", "Risk", "EAModule='Task'", 9999, "Risk Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                Risk.Items.Add(New ListItem(rs.Fields("Risk").Value))
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If ChangeRequestID.Items.Count < 1 Then
            ChangeRequestID.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            ' Offers only change requests with a positive ID whose status is not Closed,
            ' Completed, Cancelled or Rejected. A task can therefore be linked only to a change
            ' that is still open.
            rs = objBiz.eaget("Change", "ChangeID", "ChangeID > 0 And Status <> 'Closed' and Status <> 'Completed' and Status <> 'Cancelled' and Status <> 'Completed' and Status <> 'Rejected'", 9999, "ChangeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                ChangeRequestID.Items.Add(New ListItem(rs.Fields("ChangeID").Value))
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.eaget("Impact", "Impact", "EAModule='Task'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                Impact.Items.Add(New ListItem(rs.Fields("Impact").Value))
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        If CompanyDropDownList.Items.Count < 1 Then
            ' Unlike the other lists, this first fill stores CompanyID as the item value and
            ' CompanyName as the text. Its blank item carries an empty value rather than a space.
            CompanyDropDownList.Items.Add(New ListItem("", ""))
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                While Not rs.EOF
                    CompanyDropDownList.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If

        Dim l_SBOnumRows As Int32
        ' The four organisation lists below (business unit, site, organization, department) are
        ' rebuilt on every first request, not only when empty. Each initial fill shows only
        ' top-level rows, meaning those with no parent company, business unit or site.
        If Page.IsPostBack = False Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items.Item(0).Text = " "
            ' The blank entry carries value 0, which matches the "= 0 or Is Null" tests used for
            ' unassigned parents in these queries.
            BusinessUnit.Items.Item(0).Value = 0
            ' l_SBOnumRows tracks the index of the last item added, so its text and value can be
            ' set right after Add. Rows with a null name are skipped and do not advance the
            ' counter. For example, three rows whose second name is null give item 1 for row one
            ' and item 2 for row three.
            l_SBOnumRows = 0
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        l_SBOnumRows = l_SBOnumRows + 1
                        BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items.Item(l_SBOnumRows).Text = rs.Fields("BusinessUnitName").Value
                        BusinessUnit.Items.Item(l_SBOnumRows).Value = rs.Fields("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If
        ' On a postback where view state brought back no items, a single blank item with value 0
        ' is added, so later code that reads the list always finds at least one entry.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            TaskSite.Items.Clear()
            TaskSite.Items.Add(" ")
            TaskSite.Items.Item(0).Text = " "
            TaskSite.Items.Item(0).Value = 0
            l_SBOnumRows = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' Sites are limited to those attached to neither a business unit nor a company.
            rs = objBiz.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("SiteName").Value) Then
                        l_SBOnumRows = l_SBOnumRows + 1
                        TaskSite.Items.Add(rs.Fields("SiteName").Value)
                        TaskSite.Items.Item(l_SBOnumRows).Text = rs.Fields("SiteName").Value
                        TaskSite.Items.Item(l_SBOnumRows).Value = rs.Fields("SiteID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If
        If TaskSite.Items.Count < 1 Then
            TaskSite.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items.Item(0).Text = " "
            Organization.Items.Item(0).Value = 0
            l_SBOnumRows = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' Organizations are limited to those with no site, business unit or company.
            rs = objBiz.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        l_SBOnumRows = l_SBOnumRows + 1
                        Organization.Items.Add(rs.Fields("OrganizationName").Value)
                        Organization.Items.Item(l_SBOnumRows).Text = rs.Fields("OrganizationName").Value
                        Organization.Items.Item(l_SBOnumRows).Value = rs.Fields("OrganizationID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items.Item(0).Text = " "
            Department.Items.Item(0).Value = 0
            l_SBOnumRows = 0
            objBiz = CreateObject("BeldaLia.biz")
            ' Departments are limited to those with no company, business unit, site or
            ' organization.
            rs = objBiz.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        l_SBOnumRows = l_SBOnumRows + 1
                        Department.Items.Add(rs.Fields("DepartmentName").Value)
                        Department.Items.Item(l_SBOnumRows).Text = rs.Fields("DepartmentName").Value
                        Department.Items.Item(l_SBOnumRows).Value = rs.Fields("DepartmentID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If
        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        If ContactID.Items.Count < 1 Then
            ContactID.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            ' A Contact login would see only its own ID. Every other login type receives the full
            ' contact list, sorted by ContactID.
            If Session("LoginType") = "Contact" Then
                rs = objBiz.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = objBiz.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            rs.Sort = "ContactID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                ContactID.Items.Add(New ListItem(rs.Fields("ContactID").Value, rs.Fields("ContactID").Value))
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        ' The test here is fewer than two items, not fewer than one. A list that holds only the
        ' blank placeholder is therefore cleared and refilled with the group names in alphabetical
        ' order.
        If ImplementorGroup.Items.Count < 2 Then
            ImplementorGroup.Items.Clear()
            ImplementorGroup.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "GroupName Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                ImplementorGroup.Items.Add(rs.Fields("GroupName").Value)
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        ' Implementor and ImplementorManager are each filled from their own call to the same agent
        ' list, sorted by AgentID.
        If Implementor.Items.Count < 1 Then
            Implementor.Items.Clear()
            Implementor.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "AgentID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    Implementor.Items.Add(rs.Fields("AgentID").Value)
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If
        If ImplementorManager.Items.Count < 1 Then
            ImplementorManager.Items.Clear()
            ImplementorManager.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "AgentID Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    ImplementorManager.Items.Add(rs.Fields("AgentID").Value)
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If CompletionType.Items.Count < 1 Then
            CompletionType.Items.Add(" ")
            objBiz = CreateObject("BeldaLia.biz")
            ' The recordset is sorted again by CompletionType after being requested in that order,
            ' so the list is alphabetical either way.
            rs = objBiz.eaget("CompletionType", "CompletionType", "EAModule='Task'", 9999, "CompletionType Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "CompletionType Asc"
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            While Not rs.EOF
                CompletionType.Items.Add(New ListItem(rs.Fields("CompletionType").Value))
                rs.MoveNext()
            End While
            rs.Close()
            objBiz = Nothing
        End If

        objBiz = CreateObject("BeldaLia.biz")
        Permitted = objBiz.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        ' This session entry carries the ID of the task to open. A value of -1 is used as the
        ' expired-license signal: the page shows the licence message and stops before loading
        ' anything. Nothing leaves this entry with no value, and in that case no record is loaded.
        recordLockID = Session("RecordLockTaskIDTryAndGetLock")
        If recordLockID = -1 Then
            ' Messages are sent as a VBScript MsgBox block placed in the ErrorMessage label. The
            ' text comes from Application under a key made of the session language and a phrase,
            ' for example "English Task", and the session's MsgBoxTitle supplies the caption.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current server license has expired. Please contact BeldaLia.biz sales at 555-0100 or 555-0101 or visit our web site at http://www.vendor.example .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not (recordLockID Is Nothing) And Not (Page.IsPostBack) Then

            CurrentTasklabel.Text = Application.Item(Session("Language") & " Task") & " " & recordLockID
            Dim LoginIDString As String = Session("LoginID")

            ' Before a new lock is taken, any lock this login still holds on the previously opened
            ' task is deleted. The previous task is remembered in RecordLockTaskID, and only
            ' RecordLock rows for module 'Task' owned by this login are removed.
            If Not IsNothing(Session("RecordLockTaskID")) Then
                objBiz = CreateObject("BeldaLia.biz")
                Permitted = objBiz.EADelete("RecordLock", "EAModuleID = " & CLng(Session("RecordLockTaskID")) & " And EAModule = 'Task' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

                objBiz = Nothing
            End If

            objBiz = CreateObject("BizClass.NET")
            ' First attempt to take the lock on the requested task. checkRecordLock then returns
            ' the current lock owner, which decides the branch below.
            Permitted = objBiz.getRecordLock(recordLockID, LoginIDString, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)

            objBiz = Nothing
            objBiz = CreateObject("BizClass.NET")
            l_return = objBiz.checkRecordLock(recordLockID, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing

            ' The lock was refused and is owned by someone else. The popup names the owner, the ID
            ' is remembered so the lock can be released on the next open, and LockTask is called.
            If Permitted = False And l_return <> Session("LoginID") Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" The Task is currently locked. You will not be able to make changes to this Incident  " & Application.Item(Session("Language") & " The Lock Owner is") & " " & l_return & "."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Session.Remove("RecordLockTaskID")
                Session.Add("RecordLockTaskID", recordLockID)
                LockTask()
            Else
                ' When this login already owns the lock, for example one left over from an earlier
                ' visit, it is deleted so the second getRecordLock can take it again.
                If l_return = Session("LoginID") Then
                    objBiz = CreateObject("BizClass.NET")
                    Permitted = objBiz.deleteRecordLock(recordLockID, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    objBiz = Nothing
                End If
                objBiz = CreateObject("BizClass.NET")
                Permitted = objBiz.getRecordLock(recordLockID, LoginIDString, "Task", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objBiz = Nothing
                ' If the second attempt also fails, the same handling as a foreign lock applies,
                ' but the popup does not name an owner.
                If Permitted = False Then
                    Session.Remove("RecordLockTaskID")
                    Session.Add("RecordLockTaskID", recordLockID)
                    LockTask()
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Task is currently locked. You will not be able to make any changes. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Else
                    ' In all three outcomes RecordLockTaskID ends up holding this task's ID. The
                    ' next task opened can then release whatever lock this one took.
                    Session.Remove("RecordLockTaskID")
                    Session.Add("RecordLockTaskID", recordLockID)
                End If
            End If

            objBiz = CreateObject("BeldaLia.biz")
            ' CLng turns the ID into a number before it is placed in the criteria text. A
            ' non-numeric ID therefore raises an error here, and under On Error this ends the
            ' load. Only one row is requested.
            rs = objBiz.EAGet("Task", "*", "TaskID = " & CLng(recordLockID), 1, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            DBID.Text = recordLockID
            ' Each field is copied only when it is not DBNull, so a null column leaves the control
            ' with whatever text it already had.
            If Not IsDBNull(rs.Fields("LastModifiedBy").Value) Then
                LastModifiedBy.Text = CStr(rs.Fields("LastModifiedBy").Value)
            End If

            If Not IsDBNull(rs.Fields("LastModifiedDate").Value) Then
                LastModifiedDate.Text = CStr(rs.Fields("LastModifiedDate").Value)
            End If

            If Not IsDBNull(rs.Fields("CreateDate").Value) Then
                CreateDate.Text = CStr(rs.Fields("CreateDate").Value)
            End If
            If Not IsDBNull(rs.Fields("Submitter").Value) Then
                Submitter.Text = CStr(rs.Fields("Submitter").Value)
            End If
            If Not IsDBNull(rs.Fields("Sequence").Value) Then
                Sequence.Text = CStr(rs.Fields("Sequence").Value)
            End If
            If Not IsDBNull(rs.Fields("CompletionDate").Value) Then
                CompletionDate.Text = CStr(rs.Fields("CompletionDate").Value)
            End If
            If Not IsDBNull(rs.Fields("StartDate").Value) Then
                StartDate.Text = CStr(rs.Fields("StartDate").Value)
            End If
            If Not IsDBNull(rs.Fields("FirstName").Value) Then
                FirstName.Text = CStr(rs.Fields("FirstName").Value)
            End If
            If Not IsDBNull(rs.Fields("LastName").Value) Then
                LastName.Text = CStr(rs.Fields("LastName").Value)
            End If
            If Not IsDBNull(rs.Fields("Phone").Value) Then
                Phone.Text = CStr(rs.Fields("Phone").Value)
            End If
            If Not IsDBNull(rs.Fields("EMail").Value) Then
                EMail.Text = CStr(rs.Fields("Email").Value)
            End If
            If Not IsDBNull(rs.Fields("Address").Value) Then
                Address.Text = CStr(rs.Fields("Address").Value)
            End If
            If Not IsDBNull(rs.Fields("City").Value) Then
                City.Text = CStr(rs.Fields("City").Value)
            End If
            If Not IsDBNull(rs.Fields("ContactID").Value) Then
                ' For drop-downs the stored value replaces the text of the blank item at index 0.
                ' That item is selected by default, so the stored value appears as the current
                ' choice without having to be in the lookup list.
                ContactID.Items.Item(0).Text = rs.Fields("ContactID").Value
            End If
            If Not IsDBNull(rs.Fields("Duration").Value) Then
                Duration.Text = CStr(rs.Fields("Duration").Value)
            End If
            If Not IsDBNull(rs.Fields("State").Value) Then
                State.Items.Item(0).Text = rs.Fields("State").Value
            End If
            If Not IsDBNull(rs.Fields("ZipCode").Value) Then
                Zip.Text = CStr(rs.Fields("ZipCode").Value)
            End If
            If Not IsDBNull(rs.Fields("Sequence").Value) Then
                Sequence.Text = CStr(rs.Fields("Sequence").Value)
            End If
            If Not IsDBNull(rs.Fields("Duration").Value) Then
                Duration.Text = CStr(rs.Fields("Duration").Value)
            End If
            If Not IsDBNull(rs.Fields("Summary").Value) Then
                Summary.Text = CStr(rs.Fields("Summary").Value)
            End If
            If Not IsDBNull(rs.Fields("Priority").Value) Then
                Priority.Items.Item(0).Text = CStr(rs.Fields("Priority").Value)
            End If
            If Not IsDBNull(rs.Fields("Impact").Value) Then
                Impact.Items.Item(0).Text = CStr(rs.Fields("Impact").Value)
            End If
            If Not IsDBNull(rs.Fields("Risk").Value) Then
                Risk.Items.Item(0).Text = CStr(rs.Fields("Risk").Value)
            End If
            If Not IsDBNull(rs.Fields("CompletionType").Value) Then
                CompletionType.Items.Item(0).Text = CStr(rs.Fields("CompletionType").Value)
            End If
            If Not IsDBNull(rs.Fields("Status").Value) Then
                Status.Items.Item(0).Text = CStr(rs.Fields("Status").Value)
            End If
            If Not IsDBNull(rs.Fields("SLA").Value) Then
                SLA.Items.Item(0).Text = CStr(rs.Fields("SLA").Value)
            End If
            If Not IsDBNull(rs.Fields("StatusReason").Value) Then
                StatusReason.Items.Item(0).Text = CStr(rs.Fields("StatusReason").Value)
            End If
            If Not IsDBNull(rs.Fields("ImplementorGroup").Value) Then
                ImplementorGroup.Items.Item(0).Text = CStr(rs.Fields("ImplementorGroup").Value)
            End If
            If Not IsDBNull(rs.Fields("Implementor").Value) Then
                Implementor.Items.Item(0).Text = CStr(rs.Fields("Implementor").Value)
            End If
            If Not IsDBNull(rs.Fields("ImplementorManager").Value) Then
                ImplementorManager.Items.Item(0).Text = CStr(rs.Fields("ImplementorManager").Value)
            End If
            If Not IsDBNull(rs.Fields("EAModuleID").Value) Then
                ' The task's EAModuleID column holds the linked change request, so it is shown in
                ' ChangeRequestID.
                ChangeRequestID.Items.Item(0).Text = CStr(rs.Fields("EAModuleID").Value)
            End If

            ' The company list is rebuilt with the stored company first, so it becomes the
            ' selection, followed by a blank and then every company. Here both text and value are
            ' the company name, unlike the ID-valued first fill, and the stored company can appear
            ' twice.
            CompanyDropDownList.Items.Clear()
            If Not IsDBNull(rs.Fields("Company").Value) Then
                CompanyDropDownList.Items.Add(New ListItem(CStr(rs.Fields("Company").Value), CStr(rs.Fields("Company").Value)))
            End If
            CompanyDropDownList.Items.Add(New ListItem("", ""))
            obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
            rs1 = obj.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs1.EOF Then
                While Not rs1.EOF
                    CompanyDropDownList.Items.Add(New ListItem(rs1.Fields("CompanyName").Value, rs1.Fields("CompanyName").Value))
                    rs1.MoveNext()
                End While
            End If
            rs1.Close()
            obj = Nothing

            ' criterias accumulates one condition per level, so each lower list is narrowed by
            ' every choice above it. For example, company "C1" and business unit "B1" make the
            ' site query use "CompanyName = 'C1' And BusinessUnitName = 'B1'".
            Dim criterias As String
            BusinessUnit.Items.Clear()
            ' The stored business unit is added first so it is selected. Without it, the first
            ' queried unit becomes the selection and also feeds the site criteria.
            If Not IsDBNull(rs.Fields("BusinessUnit").Value) Then
                BusinessUnit.Items.Add(New ListItem(CStr(rs.Fields("BusinessUnit").Value), CStr(rs.Fields("BusinessUnit").Value)))
            End If

            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                    criterias = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    ' A blank company selection limits business units to those with no company (ID
                    ' 0 or null).
                    criterias = "(CompanyID = 0 or CompanyID Is Null) "
                End If
            End If
            obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
            rs1 = obj.EAGet("BusinessUnit", "BusinessUnitName", criterias, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs1.EOF Then
                While Not rs1.EOF
                    If Not IsDBNull(rs1.Fields("BusinessUnitName").Value) Then
                        BusinessUnit.Items.Add(New ListItem(CStr(rs1.Fields("BusinessUnitName").Value), CStr(rs1.Fields("BusinessUnitName").Value)))
                    End If
                    rs1.MoveNext()
                End While
            End If
            rs1.Close()
            obj = Nothing

            ' The trailing blank item lets the user clear the business unit. Because it comes
            ' last, it is never the default selection.
            BusinessUnit.Items.Add(New ListItem("", ""))

            TaskSite.Items.Clear()
            ' The site list follows the same pattern: the stored site first, then the sites
            ' matching the accumulated criteria, then a trailing blank.
            If Not IsDBNull(rs.Fields("Site").Value) Then
                TaskSite.Items.Add(New ListItem(CStr(rs.Fields("Site").Value), CStr(rs.Fields("Site").Value)))
            End If
            If Not IsNothing(BusinessUnit.SelectedItem) Then
                If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                    If Len(criterias) = 0 Then
                        criterias = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        criterias = criterias & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If
            obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
            rs1 = obj.EAGet("Site", "SiteName", criterias, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs1.EOF Then
                While Not rs1.EOF
                    If Not IsDBNull(rs1.Fields("SiteName").Value) And Not IsDBNull(rs1.Fields("SiteName").Value) Then
                        TaskSite.Items.Add(New ListItem(CStr(rs1.Fields("SiteName").Value), CStr(rs1.Fields("SiteName").Value)))
                    End If
                    rs1.MoveNext()
                End While
            End If
            rs1.Close()
            obj = Nothing
            TaskSite.Items.Add(New ListItem("", ""))

            Organization.Items.Clear()
            If Not IsDBNull(rs.Fields("Organization").Value) Then
                Organization.Items.Add(New ListItem(CStr(rs.Fields("Organization").Value), CStr(rs.Fields("Organization").Value)))
            End If
            ' The Organization query and its trailing blank are added only while the site list has
            ' a selected item. Site names are appended to the same criteria, so the organization
            ' query carries the company and business unit conditions as well.
            If Not IsNothing(TaskSite.SelectedItem) Then
                If Trim(TaskSite.SelectedItem.Text) <> "" Then
                    If Len(criterias) = 0 Then
                        criterias = " SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                    Else
                        criterias = criterias & " And SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
                rs1 = obj.EAGet("Organization", "OrganizationName", criterias, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs1.EOF Then
                    While Not rs1.EOF
                        If Not IsDBNull(rs1.Fields("OrganizationName").Value) Then
                            Organization.Items.Add(New ListItem(CStr(rs1.Fields("OrganizationName").Value), CStr(rs1.Fields("OrganizationName").Value)))
                        End If
                        rs1.MoveNext()
                    End While
                End If
                rs1.Close()
                obj = Nothing

                Organization.Items.Add(New ListItem("", ""))

            End If

            ' Departments are narrowed by every level chosen above, with the organization name
            ' appended last.
            Department.Items.Clear()
            If Not IsDBNull(rs.Fields("Department").Value) Then
                Department.Items.Add(New ListItem(CStr(rs.Fields("Department").Value), CStr(rs.Fields("Department").Value)))
            End If
            If Not IsNothing(Organization.SelectedItem) Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(criterias) = 0 Then
                        criterias = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        criterias = criterias & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
                rs1 = obj.EAGet("Department", "DepartmentName", criterias, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs1.EOF Then
                    While Not rs1.EOF
                        If Not IsDBNull(rs1.Fields("DepartmentName").Value) Then
                            Department.Items.Add(New ListItem(CStr(rs1.Fields("DepartmentName").Value), CStr(rs1.Fields("DepartmentName").Value)))
                        End If
                        rs1.MoveNext()
                    End While
                End If
                rs1.Close()
                obj = Nothing

                Department.Items.Add(New ListItem("", ""))
            End If

            ' The save button's caption is changed to the translated "Modify", because an existing
            ' task is being edited. Delete is enabled only on this load path.
            SaveTask.Text = Application.Item(Session("Language") & " Modify")
            DeleteTask.Enabled = True

            '************************************************ VERSION DROP DOWN ******************************************
            'First we need to populate the drop down asset with the appropriate values from the category table. 
            'If the record for task actually has a value for this field we must display it.
            '*************************************************************************************************************
            AssetDropDownList.Items.Clear()

            'Begin Prod Ver Plat DB

            If Not IsDBNull(rs.Fields("Tier1").Value) Then
                ' The stored Tier1 product is placed first and selected. A blank and then the
                ' product list follow, limited here also to categorizations whose company equals
                ' the selected company value.
                Product.Items.Clear()
                Product.Items.Add(rs.Fields("Tier1").Value)

                Product.Items.Add(" ")
                obj = CreateObject("BeldaLia.biz")
                rs1 = obj.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule is Null or EAModule = '') and ((Company is NULL or Company = '' or Company = '" & Replace(CompanyDropDownList.SelectedItem.Value, "'", "''") & "') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs1.EOF Then
                    rs1.MoveFirst()
                End If
                While Not rs1.EOF
                    Product.Items.Add(rs1.Fields("Product").Value)
                    rs1.MoveNext()
                End While
                rs1.Close()
                obj = Nothing

                ' Item 0's value is set to the stored product explicitly, so the value matches the
                ' selected text.
                Product.Items(0).Value = CStr(rs.Fields("Tier1").Value)
            Else
                Product.Items.Add(" ")
            End If

            ' Versions are fetched only when a Tier2 value is stored and the selected product is
            ' not the blank. The product text is the filter, and the stored version goes first.
            If Not IsDBNull(rs.Fields("Tier2").Value) And Product.SelectedItem.Text <> " " Then
                QueryString = Product.SelectedItem.Text

                Version.Items.Clear()
                Version.Items.Add(rs.Fields("Tier2").Value)
                Version.Items.Add(" ")
                obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
                rs1 = obj.getVersionList("Change", Replace(QueryString, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs1.EOF Then
                    rs1.MoveFirst()
                End If
                While Not rs1.EOF
                    Version.Items.Add(rs1.Fields("Version").Value)
                    rs1.MoveNext()
                End While
                rs1.Close()
                obj = Nothing
            Else
                Version.Items.Add(" ")
            End If

            ' Platforms need a stored Tier3 plus a non-blank product and version. criteria(4)
            ' declares five slots, 0 to 4. Slots 0 and 1 take the product and version, slots 2 and
            ' 3 are set to a space, and slot 4 is left unset.
            If Not IsDBNull(rs.Fields("Tier3").Value) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> " " Then
                Platform.Items.Clear()
                Platform.Items.Add(rs.Fields("Tier3").Value)
                Platform.Items.Add(" ")
                Dim criteria(4) As Object

                If (Product.SelectedItem.Value) <> " " Then
                    criteria(0) = Replace(Product.SelectedItem.Text, "'", "''")
                End If

                If (Version.SelectedItem.Value) <> " " Then
                    criteria(1) = Replace(Version.SelectedItem.Text, "'", "''")
                End If

                criteria(2) = " "
                criteria(3) = " "

                obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
                rs1 = obj.getPlatformList("Change", criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs1.EOF Then
                    rs1.MoveFirst()
                End If
                While Not rs1.EOF
                    Platform.Items.Add(rs1.Fields("Platform").Value)
                    rs1.MoveNext()
                End While
                rs1.Close()
                obj = Nothing
            Else
                Platform.Items.Add(" ")
            End If

            ' The database list uses product, version and platform as filters and leaves slot 3
            ' empty. Its values are read from the DB field.
            If Not IsDBNull(rs.Fields("Tier4").Value) And Product.SelectedItem.Text <> " " And Version.SelectedItem.Text <> "  " And Platform.SelectedItem.Text <> " " Then
                Database.Items.Clear()
                Database.Items.Add(rs.Fields("Tier4").Value)
                Database.Items.Add(" ")
                Dim criteria(4) As Object
                criteria(0) = Replace(Product.SelectedItem.Text, "'", "''")
                criteria(1) = Replace(Version.SelectedItem.Text, "'", "''")

                criteria(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                criteria(3) = ""

                obj = Microsoft.VisualBasic.CreateObject("BeldaLia.biz")
                rs1 = obj.getDatabaseList("Change", criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs1.EOF Then
                    rs1.MoveFirst()
                End If
                While Not rs1.EOF
                    Database.Items.Add(rs1.Fields("DB").Value)
                    rs1.MoveNext()
                End While
                rs1.Close()
                obj = Nothing
            End If

            'End Prod Ver Plat
            rs.Close()
            objBiz = Nothing
        Else
            ' Whenever the record block is skipped, the database list is guaranteed at least one
            ' blank item.
            If Database.Items.Count < 1 Then Database.Items.Add(" ")
        End If
        ' SetLoginView is called on every request, after the task record has been loaded.
        SetLoginView()

        ' The asset list is rebuilt on every request because its owner depends on the current
        ' contact selection. The previous selection is restored only if that asset is still in the
        ' new list.
        Dim selectedAsset As String = AssetDropDownList.SelectedValue
        AssetDropDownList.Items.Clear()
        AssetDropDownList.Items.Add(" ")
        objBiz = CreateObject("BeldaLia.biz")
        If Session("LoginType") = "Contact" Then
            rs = objBiz.getContactAssetList("Owner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' For non-contact logins, the asset owner is the contact chosen in ContactID. Changing
            ' the contact and posting back therefore changes the assets offered.
            rs = objBiz.getContactAssetList("Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        If Not rs.EOF Then
            rs.MoveFirst()
        End If
        While Not rs.EOF
            AssetDropDownList.Items.Add(rs.Fields("Asset").Value)
            rs.MoveNext()
        End While
        If Not IsNothing(AssetDropDownList.Items.FindByValue(selectedAsset)) Then AssetDropDownList.SelectedValue = selectedAsset

        rs.Close()
        objBiz = Nothing

        ' RestoreDirtyData runs after the record fields are filled. Anything it sets on the first
        ' request therefore overrides the values just loaded.
        If Page.IsPostBack = False Then
            RestoreDirtyData()
        End If

        Dim ForceCat As Object = Session("ForceCategorization")
        ' When categorization is forced, the four category labels are bolded as a visual cue.
        If ForceCat = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If

        ' StartNewTask acts as a one-shot flag. ClearTask runs once, and the flag is set back to
        ' "False" so later postbacks do not clear the form again.
        If Session("StartNewTask") = "True" Then
            ClearTask()
            Session.Remove("StartNewTask")
            Session.Add("StartNewTask", "False")
        End If

        ' A contact picked elsewhere is copied into the form from session values. Index 0 of each
        ' drop-down is selected and its text is overwritten. For State the value is set to the
        ' contact's state too. The flag is removed so this happens only once.
        If Session("AddContactToTask") = True Then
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
            CompanyDropDownList.SelectedItem.Text = Session.Item("SelectedContactCompany")
            ' Department could be empty at this point. A blank item is added first so that
            ' selecting and writing index 0 does not fail.
            If Department.Items.Count < 1 Then
                Department.Items.Add("")
            End If
            Department.SelectedIndex = 0
            Department.SelectedItem.Text = Session("SelectedContactDepartment")
            Zip.Text = Session("SelectedContactZip")

            Session.Remove("AddContactToTask")
        End If

' Target of the On Error statement at the top. Placing it at the end of the sub means a trapped
' error skips all remaining steps instead of resuming.
err_Renamed:
    End Sub


End Class
