Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Problem
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'Put user code to initialize the page here
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ProcError
        End If
        'the logged in user can access this page. Redirect them to their correct console page
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session.Item("ConsolePage"))
        End If


        'Clear out anything in the error message label
        ErrorMessage.Text = ""

        If Session("Tracing") = "False" Then
            On Error GoTo ProcError
        End If
        'Set the local id for the users language preference. There is surely a better way to do this, part of the .NET framework.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        'Check to make sure the user is logged in. If they were on this page and logged out by the login page they were redirected to this page when they logged in since this was their current page
        If Session.Item("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Incident") = False Then Response.Redirect("Contact.aspx")
        'Check to see if the user is logged in
        If Session.Item("LoginType") <> "Contact" And Session.Item("LoginType") <> "LDAP-Contact" Then
            If StillLoggedIn() = False And Session.Item("LoginType") <> "LDAP-Agent" Then Response.Redirect("Login.aspx")
        End If
        'If this a http post back skip this section. Otherwise get set up the tooltip.
        If Page.IsPostBack = False Then LoadToolTip()
        'Get the recordset of the incident from the widget.
        Dim rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        Dim currentLockOwner As String
        Dim biz As Object
        Dim Record As Object
        Dim TempValue As Object
        Dim Success As Boolean
        Dim LockTest As String
        Dim CurrentTemp As String
        Dim Category1 As String
        Dim ProductCheck As String
        Dim ProductString As String
        Dim SQLWhere As String
        Dim ProblemIDTryAndGet As Object

        If State.Items.Count < 1 Then
            State.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.

            While Not rs.EOF
                State.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("ShortName").Value & " - " & rs.Fields("State").Value, rs.Fields("ShortName").Value))
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If

        'Start the Status drop down list. Bring it in from the application variable.
        If Status.Items.Count < 1 Then

            Status.Items.Add(" ")
            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.getStatusList("Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If


        'Add a blank item to reorgstatusreason field if it 
        'is populated as when the user hits save an item is added
        'to the top of the list, the hope is that they will select it
        'the ayspx code actually checks to see if (not anySelected and itemcount < 1) then 
        'throw a javascript popup telling them to pick something.
        If StatusReason.Items.Count < 1 Then StatusReason.Items.Add(" ")

        'Start the Priority drop down list
        If Priority.Items.Count < 1 Then

            'Add a blank item to Priority drop down list
            Priority.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.getPriorityList("Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            rs.Sort = "PriorityID Asc"
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                Priority.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("PriorityID").Value))

                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If


        'Start the Impact drop down list
        If Impact.Items.Count < 1 Then
            Impact.Items.Add(" ")

            'Call the widget to get the recordset.
            biz = CreateObject("EasyAccess.biz")
            rs = biz.eaget("Impact", "Impact", "EAModule='Problem'", 9999, "Impact Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                Impact.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Impact").Value))

                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If

        'Start the Urgency dropdown list

        If Urgency.Items.Count < 1 Then
            Urgency.Items.Add(" ")

            'Call the widget to get the recordset.
            biz = CreateObject("EasyAccess.biz")
            rs = biz.eaget("Urgency", "Urgency", "EAModule='Problem'", 9999, "UrgencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF


                Urgency.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Urgency").Value))

                rs.MoveNext()
            End While
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If

        'Start the Problem Driver dropdown list
        If ProblemDriver.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            ProblemDriver.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.EAGet("ProblemDriver", "ProblemDriver", "EAModule = 'Problem'", 9999, "ProblemDriverID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                'Put the next status in the list box.
                ProblemDriver.Items.Add(rs.Fields("ProblemDriver").Value)

                'Increment the record pointer.
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing
        End If


        'Start the Product dropdownlist which will be categorizations scoped.
        If Product.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            Product.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                'Put the next status in the list box.
                Product.Items.Add(rs.Fields("Product").Value)

                'Increment the record pointer.
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If

        'Start the Version dropdownlist
        If Version.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            Version.Items.Add(" ")

        End If

        'Start the Platform dropdownlist
        If Platform.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            Platform.Items.Add(" ")


        End If

        'Start the Database dropdownlist
        If Database.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            Database.Items.Add(" ")

        End If

        'Start the SLA dropdownlist
        If SLA.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            SLA.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.getSLAShortList("Problem", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                'Put the next status in the list box.
                SLA.Items.Add(rs.Fields("SLAName").Value)

                'Increment the record pointer.
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing


        End If

        'Start the Vendor SLA dropdownlist
        If VendorSLA.Items.Count < 1 Then
            'Add an empty item to the dropdown list. This will handle the unselect scenario
            VendorSLA.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.getSLAShortList("Problem", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()


            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                'Put the next status in the list box.
                VendorSLA.Items.Add(rs.Fields("SLAName").Value)

                'Increment the record pointer.
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing


        End If

        'Start the Company dropdownlist.
        If CompanyDropDownList.Items.Count < 1 Then
            CompanyDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

            biz = CreateObject("EasyAccess.biz")

            rs = biz.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            'Call the widget to get the recordset.

            If Not rs.EOF Then
                While Not rs.EOF
                    CompanyDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))

                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing


        End If

        If Page.IsPostBack = False Then
            Me.BusinessUnit.Items.Clear()

            Me.BusinessUnit.Items.Add(" ")
            Me.BusinessUnit.Items(0).Text = " "
            Me.BusinessUnit.Items(0).Value = 0
            Dim counter1 As Integer = 0

            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        counter1 = counter1 + 1
                        Me.BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)

                        Me.BusinessUnit.Items(counter1).Text = rs.Fields("BusinessUnitName").Value
                        Me.BusinessUnit.Items(counter1).Value = rs.Fields("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If
        If Me.BusinessUnit.Items.Count < 1 Then
            Me.BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            SiteDropDown.Items.Clear()

            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            Dim counter1 As Integer = 0

            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("SiteName").Value) Then
                        counter1 = counter1 + 1
                        SiteDropDown.Items.Add(rs.Fields("SiteName").Value)

                        SiteDropDown.Items(counter1).Text = rs.Fields("SiteName").Value
                        SiteDropDown.Items(counter1).Value = rs.Fields("SiteID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If
        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            Organization.Items.Clear()

            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            Dim counter1 As Integer = 0

            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        counter1 = counter1 + 1
                        Organization.Items.Add(rs.Fields("OrganizationName").Value)

                        Organization.Items(counter1).Text = rs.Fields("OrganizationName").Value
                        Organization.Items(counter1).Value = rs.Fields("OrganizationID").Value
                    End If
                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        If Page.IsPostBack = False Then
            Me.Department.Items.Clear()

            Me.Department.Items.Add(" ")
            Me.Department.Items(0).Text = " "
            Me.Department.Items(0).Value = 0
            Dim counter1 As Integer = 0

            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        counter1 = counter1 + 1
                        Me.Department.Items.Add(rs.Fields("DepartmentName").Value)

                        Me.Department.Items(counter1).Text = rs.Fields("DepartmentName").Value
                        Me.Department.Items(counter1).Value = rs.Fields("DepartmentID").Value

                    End If
                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If
        If Me.Department.Items.Count < 1 Then
            Me.Department.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If

        'Start the ContactID dropdownlist.
        If ContactID.Items.Count < 1 Then

            'Add a blank item to the dropdown list
            ContactID.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")

            'If the logged in user is a Contact then restrict the Contact IDs listed
            If Session("LoginType") = "Contact" Then
                'Call the widget to get the recordset.
                rs = biz.getContactList("ContactID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            Else
                'The logged in user is an Agent so list all contacts
                rs = biz.getContactList("1=1", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            End If

            rs.Sort = "ContactID Asc"
            If Not rs.EOF Then rs.MoveFirst()

            'Loop through the records and put the data into the labels and dropdownlists that will display the call data.
            While Not rs.EOF
                If Not IsDBNull(rs.Fields("ContactID").Value) Then
                    ContactID.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("ContactID").Value))
                End If
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If

        'Start the AssignedToGroup dropdownlist
        If AssignedToGroup.Items.Count < 1 Then
            AssignedToGroup.Items.Clear()

            'Add a blank item to the dropdown list
            AssignedToGroup.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            'Call the widget to get the recordset.
            rs = biz.EAGet("Groups", "*", "GroupStatus <> 'Inactive' and GroupName <> 'Contacts'", 99999, "GroupName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then rs.MoveFirst()

            'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
            While Not rs.EOF

                'Put the next status in the list box.
                AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)

                'Increment the record pointer.
                rs.MoveNext()
            End While

            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing

        End If
        'Start the AssignedTo dropdownlist. Do not clear items as this will impact the Select box.
        If AssignedTo.Items.Count < 1 Then
            'Clear all of the items so that no dups occur.
            AssignedTo.Items.Clear()

            'Add a blank item to the dropdown list
            AssignedTo.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            rs = biz.getAgentList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    AssignedTo.Items.Add(rs.Fields("AgentID").Value)

                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing
        End If

        'Start the Problem Manager dropdownlist
        If ProblemManager.Items.Count < 1 Then
            'Clear all of the items to be safe
            ProblemManager.Items.Clear()

            'Add a blank item to the dropdown list
            ProblemManager.Items.Add(" ")

            biz = CreateObject("EasyAccess.biz")
            rs = biz.getAgentList(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    ProblemManager.Items.Add(rs.Fields("AgentID").Value)

                    rs.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs.Close()
            biz = Nothing
        End If
        biz = CreateObject("EasyAccess.biz")
        Success = biz.CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Incident", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

        biz = Nothing
        If Success = False Then

            'Used if the user has no permission to delete.
            DeleteIncident.Enabled = False

        End If
        'Get the values out of the application and session variables

        If IsNothing(Session.Item("RecordLockProblemIDTryAndGetLock")) = False Then ProblemIDTryAndGet = Session.Item("RecordLockProblemIDTryAndGetLock")

        'If problemID is not numeric then this page is being called from somewhere other than the Problem Search or the Problem Console page.
        'This means that either the user clicked the New Problem button on the Console, Contact or KE Pages.
        If IsNothing(ProblemIDTryAndGet) = False Then
            If Not Trim(ProblemIDTryAndGet) = "" Then
                If IsNumeric(ProblemIDTryAndGet) = True Then

                    Session.Remove("RecordLockProblemIDTryAndGetLock")
                    Session.Add("RecordLockProblemIDTryAndGetLock", ProblemIDTryAndGet)
                End If
            End If
        End If
        If IsNumeric(ProblemIDTryAndGet) = False Then
            ProblemLabel.Text = Application.Item(Session("Language") & " Problem")
            DeleteIncident.Enabled = False
            CreateKnownError.Enabled = False
            ResolveRelatedIncidents.Enabled = False
            RelateIncident.Enabled = False
            PrintIncident.Enabled = False
            CreateKB.Enabled = False
            ImpactedAreasButton.Enabled = False
            ResolutionButton.Enabled = False
            FinancesButton.Enabled = False
            Associations.Enabled = False
        End If
        'Translate the web page into the current language if this is the first time into the page.
        If Session("Language") <> "English" And Page.IsPostBack = False Then Translate()

        'Display an error if the number of licensed servers has been exceed. In that case ProblemID will be -1
        If ProblemIDTryAndGet = (-1) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " Your Current Server License has expired. Please contact your .Biz Administrator.") & " """ & ", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        '-------------------------------------------------------------------------------------
        'If the first time into a problem populate it with recordset values
        '-------------------------------------------------------------------------------------

        If IsNumeric(ProblemIDTryAndGet) And Page.IsPostBack = False Then
            ProblemLabel.Text = Application.Item(Session("Language") & " Problem") & " " & ProblemIDTryAndGet

            currentLockOwner = Session.Item("LoginID")

            '------------------------------------------------------------------------------------
            'Check to see if another user is in the current incident.
            '------------------------------------------------------------------------------------
            If IsNothing(Session.Item("RecordLockProblemID")) = False Then
                TempValue = CreateObject("EasyAccess.biz")
                Success = TempValue.EADelete("RecordLock", "EAModuleID = " & Session.Item("RecordLockProblemID") & " And EAModule = 'Problem' And LockOwner = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                TempValue = Nothing

            End If
            If ProblemIDTryAndGet > 0 Then


                TempValue = CreateObject("BizClass.NET")
                LockTest = TempValue.checkRecordLock(ProblemIDTryAndGet, "Problem", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                TempValue = Nothing

                If Not LockTest = "False" And LockTest <> Session.Item("LoginID") Then
                    'The Problem is locked by another user. Show the lock owner and lock the form.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Problem is currently locked. You will not be able to make changes to this Problem.") & " " & Application.Item(Session.Item("Language") & " The Lock Owner is") & " " & LockTest & ".""" & ", vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
                    Session.Remove("RecordLockProblemID")
                    Session.Add("RecordLockProblemID", ProblemIDTryAndGet)
                    LockProblem()
                Else
                    If LockTest = Session.Item("LoginID") Then
                        'Problem is currently locked by the current user. Lets delete the lock and place on again in case
                        'that the lock is not there for some reason.
                        TempValue = CreateObject("BizClass.NET")
                        Success = TempValue.deleteRecordLock(ProblemIDTryAndGet, "Problem", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        TempValue = Nothing
                    End If
                    'Try to get the lock for the current user.
                    TempValue = CreateObject("BizClass.NET")
                    Success = TempValue.getRecordLock(ProblemIDTryAndGet, currentLockOwner, "Problem", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                    TempValue = Nothing

                    'If the current user could not get the record lock then lock the form.
                    If Success = False Then
                        Session.Remove("RecordLockProblemID")
                        Session.Add("RecordLockProblemID", ProblemIDTryAndGet)
                        LockProblem()
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & " The Problem is currently locked. You will not be able to make changes to this Problem.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"

                    Else
                        Session.Remove("RecordLockProblemID")
                        Session.Add("RecordLockProblemID", ProblemIDTryAndGet)
                    End If
                End If
            End If


            If Not IsNothing(Session.Item("WorklogTimeEntryRedirect")) Then

                If Session.Item("WorklogTimeEntryRedirect") = "True" Then Response.Redirect("ProblemWorklog.aspx")
            End If


            'Show the Problem Record
            biz = CreateObject("EasyAccess.biz")
            rs = biz.EAGet("Problem", "*", "ProblemID = " & ProblemIDTryAndGet, 999, "ProblemID Desc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            'Loop through the records and put the data into the labels and dropdownlists that will display
            'the Problem data, TextBoxes etc.

            'Assigned to and assigned to group are the same db column. We have limited these values to length of 50 and we are stroing the
            'group name in the database.  This creats an issue where the group name will overwrite the user name that has possibly been assigned
            'to this incident if Assigned To group is set after incident. This should be checked when setting a users to group an id is being passed
            'if the db column is exceeded then we are entering group name in the database.

            'Assign the values from the recordset to the labels, drop down lists textboxes etc
            ProblemID.Text = ProblemIDTryAndGet
            ProblemLabel.Text = Application.Item(Session("Language") & " Problem") & " " & ProblemIDTryAndGet

            If Not IsDBNull(rs.Fields("FirstName").Value) Then FirstName.Text = rs.Fields("FirstName").Value
            If Not IsDBNull(rs.Fields("LastName").Value) Then LastName.Text = rs.Fields("LastName").Value
            If Not IsDBNull(rs.Fields("ContactPhone").Value) Then Phone.Text = rs.Fields("ContactPhone").Value
            If Not IsDBNull(rs.Fields("ContactEMail").Value) Then EMail.Text = rs.Fields("ContactEmail").Value
            If Not IsDBNull(rs.Fields("Address").Value) Then Address.Text = rs.Fields("Address").Value
            If Not IsDBNull(rs.Fields("City").Value) Then City.Text = rs.Fields("City").Value


            If Not IsDBNull(rs.Fields("CreateDate").Value) Then CreateDate.Text = rs.Fields("CreateDate").Value
            If Not IsDBNull(rs.Fields("StatusReason").Value) Then
                StatusReason.Items(0).Text = rs.Fields("StatusReason").Value
            End If

            If Not IsDBNull(rs.Fields("KnownErrorID").Value) Then
                Session.Remove("ProblemKnownErrorID")
                Session.Add("ProblemKnownErrorID", rs.Fields("KnownErrorID").Value)
                CreateKnownError.Text = Application.Item(Session("Language") & " Known Error") & " " & rs.Fields("KnownErrorID").Value
            Else
                Session.Remove("ProblemKnownErrorID")
                CreateKnownError.Text = Application.Item(Session("Language") & " Create Known Error")
            End If
            If Not IsDBNull(rs.Fields("Impact").Value) Then Impact.Items(0).Text = rs.Fields("Impact").Value
            If Not IsDBNull(rs.Fields("Urgency").Value) Then Urgency.Items(0).Text = rs.Fields("Urgency").Value

            If Not IsDBNull(rs.Fields("ProblemManager").Value) Then ProblemManager.Items(0).Text = rs.Fields("ProblemManager").Value
            If Not IsDBNull(rs.Fields("ProblemDriver").Value) Then ProblemDriver.Items(0).Text = rs.Fields("ProblemDriver").Value
            If Not IsDBNull(rs.Fields("VendorSLA").Value) Then VendorSLA.Items(0).Text = rs.Fields("VendorSLA").Value
            If Not IsDBNull(rs.Fields("ContactID").Value) Then
                ContactID.Items(0).Text = rs.Fields("ContactID").Value
                ContactID.SelectedIndex = 0
            End If
            If Not IsDBNull(rs.Fields("TargetResolutionDate").Value) Then TargetResolutionDate.Text = rs.Fields("TargetResolutionDate").Value
            If Not IsDBNull(rs.Fields("Reproducible").Value) Then
                If rs.Fields("Reproducible").Value = "True" Then YesReproduce.Checked = True
                If rs.Fields("Reproducible").Value = "False" Then NoReproduce.Checked = True
            End If

            If Not IsDBNull(rs.Fields("VendorName").Value) Then VendorName.Text = rs.Fields("VendorName").Value
            If Not IsDBNull(rs.Fields("ResolutionSummary").Value) Then
                Session.Remove("ProblemResolution")
                Session.Add("ProblemResolution", rs.Fields("ResolutionSummary").Value)
            End If
            If Not IsDBNull(rs.Fields("Ticket").Value) Then Ticket.Text = rs.Fields("Ticket").Value
            If Not IsDBNull(rs.Fields("VendorContact").Value) Then VendorContact.Text = rs.Fields("VendorContact").Value
            If Not IsDBNull(rs.Fields("VendorPhone").Value) Then VendorPhone.Text = rs.Fields("VendorPhone").Value
            If Not IsDBNull(rs.Fields("VendorEmail").Value) Then VendorEmail.Text = rs.Fields("VendorEmail").Value
            If Not IsDBNull(rs.Fields("AssignedDate").Value) Then AssignedDate.Text = rs.Fields("AssignedDate").Value


            If Not IsDBNull(rs.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = rs.Fields("LastModifiedDate").Value
            If Not IsDBNull(rs.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = rs.Fields("LastModifiedBy").Value
            If Not IsDBNull(rs.Fields("CreateDate").Value) Then CreateDate.Text = rs.Fields("CreateDate").Value
            If Not IsDBNull(rs.Fields("ProblemID").Value) Then
                ProblemID.Text = rs.Fields("ProblemID").Value



                ProblemLabel.Text = Application.Item(Session("Language") & " Problem") & " " & rs.Fields("ProblemID").Value
                Session.Remove("CurrentProblemID")
                Session.Add("CurrentProblemID", rs.Fields("ProblemID").Value)


            End If
            If Not IsDBNull(rs.Fields("Sequence").Value) Then Sequence.Text = rs.Fields("Sequence").Value

            If Not IsDBNull(rs.Fields("KBID").Value) Then

                CreateKB.Text = Application.Item(Session("Language") & " KB") & " " & rs.Fields("KBID").Value & " Created!"
                CreateKB.Enabled = True
                Session.Remove("ProblemKBID")
                Session.Add("ProblemKBID", rs.Fields("KBID").Value)
            Else
                CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge")
                Session.Remove("ProblemKBID")
            End If


            If Not IsDBNull(rs.Fields("State").Value) Then
                State.Items(0).Text = rs.Fields("State").Value
                State.Items(0).Value = rs.Fields("State").Value
                State.SelectedIndex = 0
            End If
            If Not IsDBNull(rs.Fields("Zip").Value) Then Zip.Text = rs.Fields("Zip").Value
            If Not IsDBNull(rs.Fields("Submitter").Value) Then Submitter.Text = rs.Fields("Submitter").Value

            If Not IsDBNull(rs.Fields("Summary").Value) Then Summary.Text = rs.Fields("Summary").Value


            If Not IsDBNull(rs.Fields("Priority").Value) Then
                Priority.Items(0).Text = rs.Fields("Priority").Value
                Priority.SelectedIndex = 0
            End If


            If Not IsDBNull(rs.Fields("Status").Value) Then
                Status.Items(0).Text = rs.Fields("Status").Value
                Status.SelectedIndex = 0
                Session.Remove("OriginalProblemStatus")
                Session.Add("OriginalProblemStatus", rs.Fields("Status").Value)
            End If
            If Not IsDBNull(rs.Fields("SLAName").Value) Then SLA.Items(0).Text = rs.Fields("SLAName").Value
            If Not IsDBNull(rs.Fields("AssignedToGroup").Value) Then AssignedToGroup.Items(0).Text = rs.Fields("AssignedToGroup").Value
            If Not IsDBNull(rs.Fields("AssignedTo").Value) Then AssignedTo.Items(0).Text = rs.Fields("AssignedTo").Value

            If Trim(AssignedToGroup.SelectedItem.Value) <> "" Then

                If Not IsDBNull(rs.Fields("AssignedTo").Value) Then
                    AssignedTo.Items(0).Text = rs.Fields("AssignedTo").Value
                Else
                    AssignedTo.Items(0).Text = " "

                End If


                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                CurrentTemp = AssignedTo.Items(0).Text
                AssignedTo.Items.Clear()
                AssignedTo.Items.Add(CurrentTemp)
                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("AgentID").Value) Then
                        If rs2.Fields("AgentID").Value <> CurrentTemp Then
                            AssignedTo.Items.Add(rs2.Fields("AgentID").Value)
                        End If
                    End If
                    rs2.MoveNext()
                End While

                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing
                AssignedTo.Items.Add(" ")
                AssignedTo.Items(0).Text = CurrentTemp

            End If

            If Not IsDBNull(rs.Fields("Tier1").Value) Then

                Product.Items.Clear()
                Product.Items.Add(rs.Fields("Tier1").Value)
                Product.Items.Add(" ")
                'Call the widget to get the recordset.

                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                If Not rs2.EOF Then rs2.MoveFirst()

                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("Product").Value) Then
                        Product.Items.Add(rs2.Fields("Product").Value)
                    End If
                    rs2.MoveNext()
                End While

                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing


                If Not IsDBNull(rs.Fields("Tier1").Value) Then Product.Items(0).Value = rs.Fields("Tier1").Value

            Else
                Product.Items.Add(" ")
            End If

            If Not IsDBNull(rs.Fields("Tier2").Value) And Not Product.SelectedItem.Text = " " Then


                Category1 = Replace(Product.SelectedItem.Text, "'", "''")

                Version.Items.Clear()
                Version.Items.Add(rs.Fields("Tier2").Value)
                Version.Items.Add(" ")

                'Call the widget to get the recordset.

                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.getVersionList("Incident", Category1, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                If Not rs2.EOF Then rs2.MoveFirst()

                'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("Version").Value) Then
                        Version.Items.Add(rs2.Fields("Version").Value)
                    End If
                    rs2.MoveNext()
                End While

                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing
            Else
                Version.Items.Add(" ")
            End If

            If Not IsDBNull(rs.Fields("Tier3").Value) And Not Product.SelectedItem.Text = " " And Not Version.SelectedItem.Text = " " Then

                Platform.Items.Clear()
                Platform.Items.Add(rs.Fields("Tier3").Value)
                Platform.Items.Add(" ")

                Dim Cat(4) As Object
                'Find out if the user has made a selection. If they didn't then there was no way to know that
                'NULL had been selected in the form so we need to put an empty string in the array.
                'Setting Selected=True will mess up the label caption which needs to have the text from the
                'recordset.
                If Not Product.SelectedItem.Value = " " Then
                    Cat(0) = Replace(Product.SelectedItem.Text, "'", "''")
                End If
                If Not Version.SelectedItem.Value = " " Then
                    Cat(1) = Replace(Version.SelectedItem.Text, "'", "''")
                End If
                Cat(2) = " "
                Cat(3) = " "

                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.getPlatformList("Incident", Cat, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                'Call the widget to get the recordset.
                If Not rs2.EOF Then rs2.MoveFirst()

                'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("Platform").Value) Then
                        Platform.Items.Add(rs2.Fields("Platform").Value)
                    End If
                    rs2.MoveNext()
                End While

                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing
            Else
                Platform.Items.Add(" ")
            End If

            If Not IsDBNull(rs.Fields("Tier4").Value) And Not Product.SelectedItem.Text = " " And Not Version.SelectedItem.Text = "  " And Not Platform.SelectedItem.Text = " " Then

                Database.Items.Clear()
                Database.Items.Add(rs.Fields("Tier4").Value)
                Database.Items.Add(" ")

                Dim Cat(4) As Object
                'Find out if the user has made a selection. If they didn't then there was no way to know that
                'NULL had been selected in the form so we need to put an empty string in the array.
                'Setting Selected=True will mess up the label caption which needs to have the text from the
                'recordset.
                Cat(0) = Replace(Product.SelectedItem.Text, "'", "''")
                Cat(1) = Replace(Version.SelectedItem.Text, "'", "''")
                Cat(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                Cat(3) = ""

                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.getDatabaseList("Incident", Cat, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                'Call the widget to get the recordset.
                If Not rs2.EOF Then rs2.MoveFirst()

                'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("DB").Value) Then Database.Items.Add(rs2.Fields("DB").Value)
                    rs2.MoveNext()
                End While

                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing


                'Bug 250: Check the global to see if
                'Check global variable to see if group assignments or problem manager are enabled

                If Session.Item("GroupAssignments") = "Enabled" Then
                    Cat(0) = Product.SelectedItem.Value
                    Cat(1) = Version.SelectedItem.Value
                    Cat(2) = Platform.SelectedItem.Value
                    Cat(3) = ""
                    Record = CreateObject("EasyAccess.biz")
                    rs2 = Record.getAssignToGroup("Problem", Cat, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                    'Call the widget to get the recordset.

                    AssignedToGroup.Items.Add(" ")

                    'Loop through the records and put the data into the labels and dropdownlists that will display the ticket data.
                    While Not rs2.EOF
                        If Not IsDBNull(rs2.Fields("GroupName").Value) Then AssignedToGroup.Items.Add(rs2.Fields("GroupName").Value)
                        rs2.MoveNext()
                    End While

                    'Close the Recordset and release your variable
                    rs2.Close()
                    Record = Nothing
                End If
            Else

                Database.Items.Add(" ")
            End If
            'eng-1476 - clear the dropdown
            AssetDropDownList.Items.Clear()

            'ENG-8817 - Add empty strings to dropdown and then set the text of the first item to the value of the problem asset id if not null
            If Not IsDBNull(rs.Fields("ProblemAssetID").Value) Then
                AssetDropDownList.Items.Add(" ")
                AssetDropDownList.Items.Add(" ")
                AssetDropDownList.Items(0).Text = rs.Fields("ProblemAssetID").Value
            Else
                AssetDropDownList.Items.Add(" ")

            End If
            'Call the widget to get the recordset.
            Record = CreateObject("EasyAccess.biz")


            If Session.Item("LoginType") = "Contact" Then
                'If the logged in user is a Contact then only list assets that contact can view.
                rs2 = Record.getContactAssetList("Owner = '" & Replace(Session.Item("LoginID"), "'", "''") & "'", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            Else
                'eng-1476 - get contact asset list for the selected contact, not the logged in contact
                'The logged in user is an Agent or an Admin

                rs2 = Record.getContactAssetList("Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            End If

            If Not rs2.EOF Then rs2.MoveFirst()

            'AssetDropDownList
            'Loop through the records and put the data into the labels and dropdownlists that will display the call data.
            While Not rs2.EOF

                'Write CI to drop down list
                If Not IsDBNull(rs2.Fields("Asset").Value) Then
                    AssetDropDownList.Items.Add(rs2.Fields("Asset").Value)
                End If

                rs2.MoveNext()
            End While
            'Close the Recordset and release your variable
            rs2.Close()
            Record = Nothing

            'Get the values that will populate the company drop down list
            CompanyDropDownList.Items.Clear()

            If Not IsDBNull(rs.Fields("CompanyName").Value) Then CompanyDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyName").Value))
            'Populate company lookup
            CompanyDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

            Record = CreateObject("EasyAccess.biz")
            rs2 = Record.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            'Call the widget to get the recordset.

            If Not rs2.EOF Then
                While Not rs2.EOF
                    CompanyDropDownList.Items.Add(New System.Web.UI.WebControls.ListItem(rs2.Fields("CompanyName").Value, rs2.Fields("CompanyName").Value))
                    rs2.MoveNext()
                End While
            End If
            'Close the Recordset and release your variable
            rs2.Close()
            Record = Nothing

            'Get the values that will populate the business unit  drop down list
            Me.BusinessUnit.Items.Clear()
            If Not IsDBNull(rs.Fields("BusinessUnit").Value) Then Me.BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("BusinessUnit").Value, rs.Fields("BusinessUnit").Value))

            If IsNothing(CompanyDropDownList.SelectedItem) = False Then
                If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                    SQLWhere = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    SQLWhere = "(CompanyID = 0 or CompanyID Is Null) "
                End If

            End If
            Record = CreateObject("EasyAccess.biz")
            rs2 = Record.EAGet("BusinessUnit", "BusinessUnitName", SQLWhere, 99999, "BusinessUnitName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            'Call the widget to get the recordset.
            If Not rs2.EOF Then

                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("BusinessUnitName").Value) Then
                        Me.BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitName").Value))
                    End If
                    rs2.MoveNext()
                End While

            End If
            'Close the Recordset and release your variable
            rs2.Close()
            Record = Nothing
            Me.BusinessUnit.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

            'Get the values that will populate the Site  drop down list
            SiteDropDown.Items.Clear()
            If Not IsDBNull(rs.Fields("Site").Value) Then SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Site").Value, rs.Fields("Site").Value))

            If Not IsNothing(Me.BusinessUnit.SelectedItem) Then


                If Trim(Me.BusinessUnit.SelectedItem.Text) <> "" Then
                    If Len(SQLWhere) = 0 Then
                        SQLWhere = " BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    Else
                        SQLWhere = SQLWhere & " And BusinessUnitName = '" & Replace(Me.BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
            End If
            Record = CreateObject("EasyAccess.biz")
            rs2 = Record.EAGet("Site", "SiteName", SQLWhere, 99999, "SiteName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

            'Call the widget to get the recordset.
            If Not rs2.EOF Then

                While Not rs2.EOF
                    If Not IsDBNull(rs2.Fields("SiteName").Value) And Not IsDBNull(rs2.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                    rs2.MoveNext()
                End While

            End If
            'Close the Recordset and release your variable
            rs2.Close()
            Record = Nothing
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

            'Get the values that will populate the Organization  drop down list
            Organization.Items.Clear()
            If Not IsDBNull(rs.Fields("Organization").Value) Then Organization.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Organization").Value, rs.Fields("Organization").Value))

            If Not IsNothing(SiteDropDown.SelectedItem) Then


                If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                    If Len(SQLWhere) = 0 Then
                        SQLWhere = " SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                    Else
                        SQLWhere = SQLWhere & " And SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.EAGet("Organization", "OrganizationName", SQLWhere, 99999, "OrganizationName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                'Call the widget to get the recordset.
                If Not rs2.EOF Then

                    While Not rs2.EOF
                        If Not IsDBNull(rs2.Fields("OrganizationName").Value) Then Organization.Items.Add(New System.Web.UI.WebControls.ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationName").Value))

                        rs2.MoveNext()
                    End While

                End If
                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing
                Organization.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            End If

            'Get the values that will populate the Department  drop down list
            Me.Department.Items.Clear()
            If Not IsDBNull(rs.Fields("Department").Value) Then Me.Department.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("Department").Value, rs.Fields("Department").Value))

            If Not IsNothing(Organization.SelectedItem) Then


                If Trim(Organization.SelectedItem.Text) <> "" Then
                    If Len(SQLWhere) = 0 Then
                        SQLWhere = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    Else
                        SQLWhere = SQLWhere & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                    End If
                End If
                Record = CreateObject("EasyAccess.biz")
                rs2 = Record.EAGet("Department", "DepartmentName", SQLWhere, 99999, "DepartmentName", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)

                'Call the widget to get the recordset.
                If Not rs2.EOF Then

                    While Not rs2.EOF
                        If Not IsDBNull(rs2.Fields("DepartmentName").Value) Then
                            Me.Department.Items.Add(New System.Web.UI.WebControls.ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentName").Value))
                        End If
                        rs2.MoveNext()
                    End While

                End If
                'Close the Recordset and release your variable
                rs2.Close()
                Record = Nothing
                Me.Department.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))

                'Close the Recordset and release your variable
                rs.Close()
                biz = Nothing

                'Check the permissions of the user and disable the buttons that they can't use.
                If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Modify", "Incident") = False Then

                    SaveIncident.Enabled = False
                End If


                If Not IsNothing(Product.SelectedItem) Then
                    ProductString = Product.SelectedItem.Text
                End If


                'Get the product names
                Product.Items.Clear()
                Product.Items.Add(ProductString)
                Product.Items.Add(" ")

                ProductCheck = ""
                'Call the widget to get the recordset.
                biz = CreateObject("EasyAccess.biz")
                If Not IsNothing(CompanyDropDownList.SelectedItem) Then

                    'Call the widget to get the recordset filtered by selected company name
                    rs = biz.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or Company is NULL or Company = '') Or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)


                Else
                    'Call the widget to get the recordset.
                    rs = biz.EAGet("Categorizations", "Product", "(EAModule='Incident' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "' Group by Product)))) Group by Product", 9999, "Product Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                End If


                'Put the returned recordset into dropdownlists or labels
                If Not rs.EOF Then rs.MoveFirst()
                While Not rs.EOF

                    If Not IsDBNull(rs.Fields("Product").Value) Then
                        If ProductCheck <> rs.Fields("Product").Value Then Product.Items.Add(rs.Fields("Product").Value)
                        ProductCheck = rs.Fields("Product").Value
                    End If
                    rs.MoveNext()
                End While

                'Close the Recordset and release your variable
                rs.Close()
                biz = Nothing

                'Set the text to the current user's language, which is in the Session variable.
                SaveIncident.Text = Application.Item(Session("Language") & " Modify Problem")

                'Enable some Problem buttons

                DeleteIncident.Enabled = True
                CreateKnownError.Enabled = True
                ResolveRelatedIncidents.Enabled = True
                RelateIncident.Enabled = True
                PrintIncident.Enabled = True
                'Check to see if the create kb button is disabled. If it is then do not
                'enable it.
                If CreateKB.Text = Application.Item(Session("Language") & " Create Knowledge") Then
                    CreateKB.Enabled = True
                End If
            End If
        End If
        SetLoginView()
        If Session.Item("StartNewProblem") = "True" Then
            'Clear the form and initialize the data from the users Profile if it exists
            ClearProblem()

            ClearDirtyData()
            'Reset to false
            Session.Remove("StartNewProblem")
            Session.Add("StartNewProblem", "False")
            Session.Remove("RecordLockProblemID")
            Session.Remove("RecordLockProblemIDTryAndGetLock")
        End If
        If Session.Item("QuickTicket") = "True" Then
            SaveIncident.Text = Application.Item(Session("Language") & " Save Problem")
            ProblemID.Text = ""
            ProblemLabel.Text = ""
            Session.Remove("QuickTicket")
            Session.Remove("RecordLockProblemIDTryAndGetLock")
        End If

        'Put the user into edit mode if they just saved a new ticket and were returned
        If IsNothing(Session.Item("ProblemLocked")) = False Then
            If Session.Item("ProblemLocked") = "True" Then
                Worklogs.Enabled = True
                AttachmentsButton.Enabled = True
                Me.Audit.Enabled = True
            End If
        End If
        'Restore any dirty data submitted by the user
        If Page.IsPostBack = False Then RestoreDirtyData()
        'Make the forced categorizations use the correct font
        If Session.Item("ForceCategorizations") = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If

        'Added line of code for new CMDB pop up
        If Session("AddContactToProblem") = True Then
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session.Item("SelectedContactID")
            FirstName.Text = Session.Item("SelectedContactFirstName")
            LastName.Text = Session.Item("SelectedContactLastName")
            EMail.Text = Session.Item("SelectedContactEMail")
            Address.Text = Session.Item("SelectedContactAddress")
            Phone.Text = Session.Item("SelectedContactPhone")
            City.Text = Session.Item("SelectedContactCity")
            State.SelectedIndex = 0
            State.SelectedItem.Text = Session.Item("SelectedContactState")
            State.SelectedItem.Value = Session.Item("SelectedContactState")

            CompanyDropDownList.SelectedIndex = 0
            CompanyDropDownList.SelectedItem.Text = Session.Item("SelectedContactCompany")

            Zip.Text = Session.Item("SelectedContactZip")

            Session.Remove("AddContactToProblem")
        End If
        'Set the Relate Incident button text. The RecordLockIncidentID ssn var is set by Problem page
        'when someone has clicked the relate button.
        If IsNothing(Session.Item("RecordLockIncidentID")) = False And IsNothing(Session.Item("RecordLockProblemID")) = False Then
            RelateIncident.Enabled = True
            RelateIncident.Text = Application.Item(Session("Language") & " Relate") & " " & Application.Item(Session("Language") & " Incident") & " " & Session.Item("RecordLockIncidentID")

        Else
            RelateIncident.Enabled = False
            RelateIncident.Text = Application.Item(Session("Language") & " Relate Incident")

        End If

        'Display an updated title for the incident which has been resolved from the resolve related incident page

        If IsNothing(Session.Item("ResolvedRelatedMessage")) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Session.Item("ResolvedRelatedMessage") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """" & "</script>"
            Session.Remove("ResolvedRelatedMessage")
        End If
ProcError:
    End Sub


End Class
