' Loads the software asset form. On each request it checks the session login, the login type and
' Read permission on Asset. It then fills any drop-down lists that are still empty, using query
' methods of a COM business object. On the first request for a record ID it checks or takes the
' record lock and copies the stored software row into the controls. The record ID arrives through
' session keys, and session flags ask the page to blank the form. Location lists cascade Company
' to BusinessUnit to Site to Organization to Department, and categorization lists cascade Tier1 to
' Tier4, so each query keys on the text selected in the list above and they must be filled in that
' order.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

Partial Public Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first request and postback alike. The guard redirects come first,
    ''' then list filling, then session flag handling. Record locking and loading follow, and run
    ''' only on a non-postback request that has a record ID. SetLoginView and the tier label styling
    ''' close the method. While tracing is off, any runtime error jumps straight to the empty label
    ''' at the end, skipping every later step with no message.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Hold the stored Tier2 to Tier4 values from the record. They can only be selected after
        ' the version, platform and DB lists are rebuilt from the selected Tier1, so they wait
        ' here until the cascade at the end of the record load.
        Dim SoftwareTier2 As String
        Dim SoftwareTier3 As String
        Dim SoftwareTier4 As String

        ' Read from session near the end of the method; only the exact string "Enabled" turns on
        ' bold tier labels.
        Dim ForceCat As Object
        Dim RecordLock As Boolean
        ' Result of checkRecordLock: the literal string "False" when no lock is reported,
        ' otherwise compared against the login ID to decide whose lock it is.
        Dim LockOwner As String
        ' Record ID to open. It stays Nothing when no session key supplies one, which disables the
        ' delete button and skips the whole lock and load block. A value of -1 stops the page with
        ' the license message, and only values above 0 take part in locking.
        Dim LockID As Object
        ' Despite its name this is set to the login ID and is passed to getRecordLock as the lock
        ' owner.
        Dim Company As String
        Dim i As Integer

        ' With tracing set to "False", any runtime error from here on ends the handler silently at
        ' err_Renamed; with any other value, errors surface normally.
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        ' Contact logins never use this page; they are sent back to their console page before any
        ' other work is done.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
    
        ErrorMessage.Text = ""

        ' The culture is applied before any list or date field is filled, so dates written into
        ' text boxes later follow it. A stored 0 leaves the server default in place.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' LoggedIn serves as the session timeout marker; once the session has lost it, the user
        ' goes to the login page with the timeout flag set.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' Single quotes in the login ID are doubled before the check, the same escaping this page
        ' applies to every value it places inside quoted SQL text. Users without Read rights on
        ' Asset go back to their console page.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Checked separately from the LoggedIn key; a failure sends the user to the plain login
        ' page without the timeout flag.
        If Not StillLoggedIn() Then
            Response.Redirect("Login.aspx")
        End If
        ' Tool tips and translation are set only on the first request; on postbacks the texts
        ' already set come back with the page state.
        If Not Page.IsPostBack Then
            LoadToolTips()     'Populate tool tips in case parts of the page is written in a different language.
        End If
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' One Recordset variable is reused for every list query below, and each block closes it
        ' before the next assignment. StatusReasonRecordset serves the status reason list and the
        ' record-specific Tier1 list while Recordset still holds the software row.
        Dim Recordset As New Recordset
        Dim StatusReasonRecordset As New Recordset

        Dim count As Integer
        Dim CurrLockID As Object

        count = 1
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            CurrLockID = Session("RecordLockSoftwareID")
        Else
            CurrLockID = ""
        End If

        ' Most lists below are fetched only while they have no items. On a postback the items come
        ' back from view state, so the Count < 1 test keeps the query from running again and the
        ' user's selection survives.
        If Status.Items.Count < 1 Then
            Status.Items.Add(" ")
            Dim objStatusList As Object
            objStatusList = CreateObject("BeldaLia.biz")
            ' Status text is used as both shown text and value, so the record load can later find
            ' the stored status with FindByValue. The blank first item lets the list show no
            ' status.
            Recordset = objStatusList.getStatusList("Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    Status.Items.Add(New ListItem(Recordset.Fields("Status").Value, Recordset.Fields("Status").Value))
                    Recordset.MoveNext()
                Loop
            End If
            ' Each recordset is closed before the variable is reassigned by the next block.
            Recordset.Close()
            ' Setting the variable to Nothing drops this page's reference to the COM object; a
            ' fresh object is created for each query.
            objStatusList = Nothing
        End If

        ' Only a blank placeholder is added here. Real reasons depend on the selected status and
        ' are fetched during the record load, where the placeholder text is replaced by the stored
        ' reason.
        If StatusReason.Items.Count < 1 Then
            If StatusReason.Items.Count < 1 Then
                StatusReason.Items.Add("")
            End If
        End If

        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            Dim objPriorityList As Object
            objPriorityList = CreateObject("BeldaLia.biz")
            ' Priority IDs serve as both text and value; the first item stays blank.
            Recordset = objPriorityList.getPriorityList("Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    Priority.Items.Add(New ListItem(Recordset.Fields("PriorityID").Value, Recordset.Fields("PriorityID").Value))
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objPriorityList = Nothing
        End If

        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add("")
            Dim ObjectAssignedList As Object
            ObjectAssignedList = CreateObject("BeldaLia.biz")
            ' Shown text is first name, a space and last name, and the value is the ContactID.
            ' Contacts missing either name are skipped, so they cannot be picked from this list.
            Recordset = ObjectAssignedList.EAGet("Contact", "ContactID, FirstName, LastName", "1=1", 9999, "LastName, FirstName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("FirstName").Value) And Not IsDBNull(Recordset.Fields("LastName").Value) Then
                        AssignedTo.Items.Add(New ListItem(Recordset.Fields("FirstName").Value & " " & Recordset.Fields("LastName").Value, Recordset.Fields("ContactID").Value))
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            ObjectAssignedList = Nothing
        End If

        ' This first fill uses CompanyID as each item's value. When a record is loaded, the whole
        ' list is replaced with items valued by company name.
        If Me.Company.Items.Count < 1 Then
            Me.Company.Items.Add(New ListItem("", ""))
            Dim objCompanyList As Object
            ' CreateObject is given an empty server name, which creates the object on the local
            ' machine.
            objCompanyList = CreateObject("BeldaLia.biz", "")
            Recordset = objCompanyList.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Do While Recordset.EOF = False
                    Me.Company.Items.Add(New ListItem(Recordset.Fields("CompanyName").Value, Recordset.Fields("CompanyID").Value))
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objCompanyList = Nothing
        End If

        ' On every first request the business unit list is rebuilt: a blank item with value 0,
        ' followed only by units that have no company. This matches the empty company selection a
        ' new record starts with.
        If Not Page.IsPostBack Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            ' count tracks the index of the item just added. The blank sits at index 0, so the
            ' first named unit raises count to 1 and is written at Items(1), and the second at
            ' Items(2). Rows with a null name skip both the add and the increment, which keeps
            ' count equal to the last index.
            count = 0
            Dim PopulateBusinessUnit As Object
            PopulateBusinessUnit = CreateObject("BeldaLia.biz")
            Recordset = PopulateBusinessUnit.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("BusinessUnitName").Value) Then
                        count = count + 1
                        ' Items.Add(String) sets only the text; the next two lines set the text
                        ' again and give the item the unit ID as its value.
                        BusinessUnit.Items.Add(Recordset.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(count).Text = (Recordset.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(count).Value = (Recordset.Fields("BusinessUnitID").Value)
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            PopulateBusinessUnit = Nothing
        End If
        ' When a postback brought back no items, a single blank item with value 0 is added so the
        ' list is never empty.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        ' Same pattern as the business unit list: a blank item with value 0, then only sites tied
        ' to neither a business unit nor a company.
        If Not Page.IsPostBack Then
            SoftwareSite.Items.Clear()
            SoftwareSite.Items.Add(" ")
            SoftwareSite.Items(0).Text = " "
            SoftwareSite.Items(0).Value = 0
            count = 0
            Dim PopulateSite As Object
            PopulateSite = CreateObject("BeldaLia.biz")
            Recordset = PopulateSite.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("SiteName").Value) Then
                        count = count + 1
                        SoftwareSite.Items.Add(Recordset.Fields("SiteName").Value)
                        SoftwareSite.Items(count).Text = (Recordset.Fields("SiteName").Value)
                        SoftwareSite.Items(count).Value = (Recordset.Fields("SiteID").Value)
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            PopulateSite = Nothing
        End If
        If SoftwareSite.Items.Count < 1 Then
            SoftwareSite.Items.Add(New ListItem(" ", 0))
        End If
        ' Organizations attached to no site, business unit or company, with the same index
        ' bookkeeping through count.
        If Not Page.IsPostBack Then
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            count = 0
            Dim PopulateOrganization As Object
            PopulateOrganization = CreateObject("BeldaLia.biz")
            Recordset = PopulateOrganization.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("OrganizationName").Value) Then
                        count = count + 1
                        Organization.Items.Add(Recordset.Fields("OrganizationName").Value)
                        Organization.Items(count).Text = (Recordset.Fields("OrganizationName").Value)
                        Organization.Items(count).Value = (Recordset.Fields("OrganizationID").Value)
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            PopulateOrganization = Nothing
        End If
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        ' Departments attached to none of company, business unit, site or organization, the
        ' narrowest of the four unassigned lists.
        If Not Page.IsPostBack Then
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            count = 0
            Dim PopulateDepartment As Object
            PopulateDepartment = CreateObject("BeldaLia.biz")
            Recordset = PopulateDepartment.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("DepartmentName").Value) Then
                        count = count + 1
                        Department.Items.Add(Recordset.Fields("DepartmentName").Value)
                        Department.Items(count).Text = (Recordset.Fields("DepartmentName").Value)
                        Department.Items(count).Value = (Recordset.Fields("DepartmentID").Value)
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            PopulateDepartment = Nothing
        End If
        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add(" ")
            Dim ObjectAssignedList As Object
            ObjectAssignedList = CreateObject("BeldaLia.biz")
            If Session("LoginType") = "Contact" Then
                Recordset = ObjectAssignedList.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                Recordset = ObjectAssignedList.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            Recordset.Sort = "ContactID Asc"
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
            End If
            Do While Recordset.EOF = False
                AssignedTo.Items.Add(New ListItem(Recordset.Fields("ContactID").Value))
                Recordset.MoveNext()
            Loop
            Recordset.Close()
            ObjectAssignedList = Nothing
        End If

        ' Publisher, Reseller and Support each get their own copy of the company names. Items are
        ' added by name only, so each item's value equals its text and the posted value is the
        ' company name rather than an ID.
        If Publisher.Items.Count < 1 Then
            Dim objColumnList As Object
            objColumnList = CreateObject("BeldaLia.biz", "")
            Recordset = objColumnList.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim CountIndex As Integer
            ' CountIndex starts at 1 because the blank item sits at index 0. It moves only when a
            ' non-null name is added, so Items(CountIndex) is always the item just added.
            CountIndex = 1
            Publisher.Items.Clear()
            Publisher.Items.Add(" ")
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("CompanyName").Value) Then
                        Publisher.Items.Add(Recordset.Fields("CompanyName").Value)
                        Publisher.Items(CountIndex).Text = (Recordset.Fields("CompanyName").Value)
                        CountIndex = CountIndex + 1
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objColumnList = Nothing
            ' The Publisher list alone ends with a second blank item after the names.
            Publisher.Items.Add(" ")
        End If

        ' The contact lists for publisher, reseller and support start with a single blank item;
        ' the record load writes the stored contact into it.
        If PublisherContact.Items.Count < 1 Then
            PublisherContact.Items.Add(" ")
        End If

        ' Same fill as Publisher, without the trailing blank item.
        If Reseller.Items.Count < 1 Then
            Dim objColumnList As Object
            objColumnList = CreateObject("BeldaLia.biz", "")
            Recordset = objColumnList.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim CountIndex As Integer
            CountIndex = 1
            Reseller.Items.Clear()
            Reseller.Items.Add(" ")
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("CompanyName").Value) Then
                        Reseller.Items.Add(Recordset.Fields("CompanyName").Value)
                        Reseller.Items(CountIndex).Text = (Recordset.Fields("CompanyName").Value)
                        CountIndex = CountIndex + 1
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objColumnList = Nothing
        End If

        If ResellerContact.Items.Count < 1 Then
            ResellerContact.Items.Add(" ")
        End If

        If Support.Items.Count < 1 Then
            Dim objColumnList As Object
            objColumnList = CreateObject("BeldaLia.biz", "")
            Recordset = objColumnList.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim CountIndex As Integer
            CountIndex = 1
            Support.Items.Clear()
            Support.Items.Add(" ")
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("CompanyName").Value) Then
                        Support.Items.Add(Recordset.Fields("CompanyName").Value)
                        Support.Items(CountIndex).Text = (Recordset.Fields("CompanyName").Value)
                        CountIndex = CountIndex + 1
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objColumnList = Nothing
        End If

        If SupportContact.Items.Count < 1 Then
            SupportContact.Items.Add(" ")
        End If

        If SupportType.Items.Count < 1 Then
            Dim objColumnList As Object
            objColumnList = CreateObject("BeldaLia.biz", "")
            ' Only types registered for the Software module are listed, sorted by name.
            Recordset = objColumnList.EAget("Type", "Type", "EAModule = 'Software'", 99999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim CountIndex As Integer
            CountIndex = 1
            SupportType.Items.Clear()
            SupportType.Items.Add(" ")
            If Recordset.EOF = False Then
                Recordset.MoveFirst()
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("Type").Value) Then
                        SupportType.Items.Add(Recordset.Fields("Type").Value)
                        SupportType.Items(CountIndex).Text = (Recordset.Fields("Type").Value)
                        CountIndex = CountIndex + 1
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objColumnList = Nothing
        End If

        ' Products come from Categorizations rows for the Asset module or with no module. A
        ' product is offered when its row has no company, or when its company equals a group name
        ' the current login belongs to, found through GroupMembers and Groups. The text Group by
        ' Product is appended to the filter so each product name comes back once.
        If Tier1.Items.Count < 1 Then
            Tier1.Items.Add("")
            Dim objTier1 As Object
            objTier1 = CreateObject("BeldaLia.biz", "")
            Recordset = objTier1.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Do While Recordset.EOF = False
                    If Not IsDBNull(Recordset.Fields("Product").Value) Then
                        Tier1.Items.Add(New ListItem(Recordset.Fields("Product").Value, Recordset.Fields("Product").Value))
                    End If
                    Recordset.MoveNext()
                Loop
            End If
            Recordset.Close()
            objTier1 = Nothing
        End If

        ' The version, platform and DB lists start with only a blank; they are filled from the
        ' selected product only when a record is loaded.
        If Tier2.Items.Count < 1 Then
            Tier2.Items.Add("")
        End If

        If Tier3.Items.Count < 1 Then
            Tier3.Items.Add("")
        End If

        If Tier4.Items.Count < 1 Then
            Tier4.Items.Add("")
        End If

        ' StartNewSoftware is a one-shot request to blank the form. It is set back to False before
        ' Clear_Info and ClearDirtyData run, so a later request does not clear the form again.
        If Session("StartNewSoftware") = "True" Then
            Session.Remove("StartNewSoftware")
            Session.Add("StartNewSoftware", "False")
            Clear_Info()
            ClearDirtyData()
        End If
        ' A record ID waiting to be opened is read here and left in session; only numeric values
        ' are written back.
        If Not IsNothing(Session("RecordLockSoftwareIDTryAndGetLock")) Then
            LockID = (Session("RecordLockSoftwareIDTryAndGetLock"))
        End If
        If Not IsNothing(LockID) Then
            If IsNumeric(LockID) Then
                Session.Remove("RecordLockSoftwareIDTryAndGetLock")
                Session.Add("RecordLockSoftwareIDTryAndGetLock", LockID)
            End If
        End If
        ' CreateNewSoftware also clears the form, but the key is removed rather than reset.
        If Session("CreateNewSoftware") = "True" Then
            Clear_Info()
            Session.Remove("CreateNewSoftware")
        End If

        ' With no pending record ID the delete button is disabled; it is enabled again at the end
        ' of a record load.
        If LockID Is Nothing Then
            DeleteSoftware.Enabled = False
        End If

        ' A value of -1 in the pending record ID brings up the license message instead of a
        ' record. The text is looked up in the Application collection under a key made of the
        ' session language, a space and the English text. It reaches the browser as a client
        ' MsgBox script placed in the ErrorMessage label. The handler then stops, so no lock is
        ' taken and no record is loaded.
        If LockID = -1 Then
            ErrorMessage.Text = "" & "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current license has expired. Please contact BeldaLia Busuiness Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Unsaved field values kept from an earlier visit are put back before the record load; for
        ' a loaded record, every non-null column then overwrites its control.
        If Not Page.IsPostBack Then
            RestoreDirtyData()
        End If
        ' Without a pending ID, the record already open in this session is reloaded. The key
        ' spelled RecordlockSoftwareID differs from RecordLockSoftwareID only in case, which the
        ' session collection ignores.
        If LockID Is Nothing Then
            LockID = Session("RecordlockSoftwareID")
        End If
        ' Lock handling and record loading run only on the first request for the page; postbacks
        ' keep the controls as the user left them.
        If (Not LockID Is Nothing) And (Not Page.IsPostBack) Then

            'Begin Record Lock and Change Control
            Company = (Session("LoginID"))
            ' Before the new record is locked, any lock this login holds on the record last opened
            ' in the session is deleted, so moving between records does not leave this user's
            ' locks behind. The filter matches the stored ID, the Software module and this login
            ' as lock owner.
            If Not IsNothing(Session("RecordLockSoftwareID")) Then
                Dim deleteObj As Object
                deleteObj = CreateObject("BeldaLia.biz", "")
                RecordLock = deleteObj.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockSoftwareID") & " And EAModule = 'Software' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                deleteObj = Nothing
            End If
            ' IDs of 0 or below skip locking but still go through the record load below.
            If LockID > 0 Then
                Dim RecordLockObject As Object
                RecordLockObject = CreateObject("BeldaLia.biz", "")
                LockOwner = RecordLockObject.checkRecordLock(LockID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
                RecordLockObject = Nothing
                ' When another user holds the lock, the message names that owner and LockSoftware
                ' makes the form read-only. VBScriptText escapes the owner name so it fits inside
                ' the quoted MsgBox string.
                If LockOwner <> "False" And LockOwner <> Session("LoginID") Then
                    ErrorMessage.Text = "" & "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Record is currently locked. You will not be able to make changes to it.") & " " & Application.Item(Session("Language") & " The Lock Owner is") & " " & VBScriptText(LockOwner) & "."", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"

                    ' The ID is stored even though another user owns the lock. The release step at
                    ' the start of the next record load only deletes locks whose owner is this
                    ' login, so it leaves the other user's lock alone.
                    Session.Remove("RecordLockSoftwareID")
                    Session.Add("RecordLockSoftwareID", LockID)

                    LockSoftware()
                Else
                    ' A lock this login already holds is removed first so that getRecordLock can
                    ' take it fresh.
                    If LockOwner = Session("LoginID") Then
                        Dim deleteObj As Object
                        deleteObj = CreateObject("BeldaLia.biz", "")
                        RecordLock = deleteObj.deleteRecordLock(LockID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        deleteObj = Nothing
                    End If
                    Dim lockObj As Object
                    lockObj = CreateObject("BeldaLia.biz", "")
                    ' A False result makes the form read-only with a message; any other result
                    ' stores the ID as the open record with the form left editable.
                    RecordLock = lockObj.getRecordLock(LockID, Company, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    lockObj = Nothing

                    If RecordLock = False Then
                        Session.Remove("RecordLockSoftwareID")
                        Session.Add("RecordLockSoftwareID", LockID)

                        LockSoftware()

                        ErrorMessage.Text = "" & "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Record is currently locked. You will not be able to make changes to it.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Else
                        Session.Remove("RecordLockSoftwareID")
                        Session.Add("RecordLockSoftwareID", LockID)

                    End If
                    ''End Record Lock and Change Control
                End If
            End If

            i = 1
            Dim soft As Object

            soft = CreateObject("BeldaLia.biz")
            ' Fetches all columns of the software row with this ID. If no row matches, every field
            ' keeps its current value, and only the version cascade and the delete button step
            ' below still run.
            Recordset = soft.EAGet("Software", "*", "SoftwareID = " & LockID, 999, "SoftwareID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Recordset.EOF = False Then
                If Not IsDBNull(Recordset.Fields("SoftwareName").Value) Then
                    ' The tracking label is HTML-encoded because it is written into the page
                    ' markup, while the session copy keeps the raw name.
                    SoftwareTrackingLabel.Text = "Software " & HttpUtility.HtmlEncode(CStr(Recordset.Fields("SoftwareName").Value))
                    Session.Remove("CurrentSoftware")
                    Session.Add("CurrentSoftware", Recordset.Fields("SoftwareName").Value)
                End If
                If Not IsDBNull(Recordset.Fields("SoftwareID").Value) Then
                    ' The open-record session key is rewritten with the ID from the database row,
                    ' so later requests reload this record.
                    DBID.Text = Recordset.Fields("SoftwareID").Value
                    Session.Remove("RecordlockSoftwareID")
                    Session.Add("RecordLockSoftwareID", Recordset.Fields("SoftwareID").Value)
                End If
                If Not IsDBNull(Recordset.Fields("CreateDate").Value) Then
                    SubmitDate.Text = Recordset.Fields("CreateDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("Submitter").Value) Then
                    Submitter.Text = Recordset.Fields("Submitter").Value
                End If
                If Not IsDBNull(Recordset.Fields("LastModifiedDate").Value) Then
                    LastModifiedDate.Text = Recordset.Fields("LastModifiedDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("LastModifiedBy").Value) Then
                    LastModifiedBy.Text = Recordset.Fields("LastModifiedBy").Value
                End If
                If Not IsDBNull(Recordset.Fields("SoftwareName").Value) Then
                    SoftwareName.Text = Recordset.Fields("SoftwareName").Value
                End If
                If Not IsDBNull(Recordset.Fields("Status").Value) Then
                    ' FindByValue returns Nothing when the stored status is not in the list;
                    ' IndexOf(Nothing) then gives -1, and setting SelectedIndex to -1 clears the
                    ' selection instead of failing.
                    Status.SelectedIndex = Status.Items.IndexOf(Status.Items.FindByValue(Recordset.Fields("Status").Value))
                End If
                If Not IsDBNull(Recordset.Fields("Description").Value) Then
                    Description.Text = Recordset.Fields("Description").Value
                End If
                If Not IsDBNull(Recordset.Fields("DownloadURL").Value) Then
                    DownloadURL.Text = Recordset.Fields("DownloadURL").Value
                End If
                If Not IsDBNull(Recordset.Fields("Quantity").Value) Then
                    Quantity.Text = Recordset.Fields("Quantity").Value
                End If

                If Not IsDBNull(Recordset.Fields("Publisher").Value) Then
                    ' Stored names are shown by selecting the blank first item and overwriting its
                    ' text. That item was added from a string with no separate value, so its value
                    ' follows the new text, and the stored name posts back even when it is not
                    ' among the listed companies. Example: a stored publisher Example Co makes
                    ' item 0 read Example Co, with every company still listed below it.
                    Publisher.SelectedIndex = 0
                    Publisher.SelectedItem.Text = Recordset.Fields("Publisher").Value
                End If
                If Not IsDBNull(Recordset.Fields("PublisherContact").Value) Then
                    PublisherContact.SelectedIndex = 0
                    PublisherContact.SelectedItem.Text = Recordset.Fields("PublisherContact").Value
                End If

                If Not IsDBNull(Recordset.Fields("Reseller").Value) Then
                    Reseller.SelectedIndex = 0
                    Reseller.SelectedItem.Text = Recordset.Fields("Reseller").Value
                End If
                If Not IsDBNull(Recordset.Fields("ResellerContact").Value) Then
                    ResellerContact.SelectedIndex = 0
                    ResellerContact.SelectedItem.Text = Recordset.Fields("ResellerContact").Value
                End If

                If Not IsDBNull(Recordset.Fields("Support").Value) Then
                    Support.SelectedIndex = 0
                    Support.SelectedItem.Text = Recordset.Fields("Support").Value
                End If
                If Not IsDBNull(Recordset.Fields("SupportContact").Value) Then
                    SupportContact.SelectedIndex = 0
                    SupportContact.SelectedItem.Text = Recordset.Fields("SupportContact").Value
                End If

                If Not IsDBNull(Recordset.Fields("SupportType").Value) Then
                    SupportType.SelectedIndex = 0
                    SupportType.SelectedItem.Text = Recordset.Fields("SupportType").Value
                End If

                ' The SupportWebSite column feeds the control named WebSite.
                If Not IsDBNull(Recordset.Fields("SupportWebSite").Value) Then
                    WebSite.Text = Recordset.Fields("SupportWebSite").Value
                End If
                If Not IsDBNull(Recordset.Fields("SupportEMail").Value) Then
                    SupportEMail.Text = Recordset.Fields("SupportEMail").Value
                End If
                If Not IsDBNull(Recordset.Fields("SupportPhone").Value) Then
                    SupportPhone.Text = Recordset.Fields("SupportPhone").Value
                End If

                If Not IsDBNull(Recordset.Fields("SupportID").Value) Then
                    SupportID.Text = Recordset.Fields("SupportID").Value
                End If

                If Not IsDBNull(Recordset.Fields("SupportPassword").Value) Then
                    SupportPassword.Text = Recordset.Fields("SupportPassword").Value
                End If

                ' Date columns reach the text boxes through the default string conversion, which
                ' follows the session culture set near the start of the method.
                If Not IsDBNull(Recordset.Fields("PurchaseDate").Value) Then
                    PurchaseDate.Text = Recordset.Fields("PurchaseDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("ReceiveDate").Value) Then
                    ReceiveDate.Text = Recordset.Fields("ReceiveDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("InstallDate").Value) Then
                    InstallDate.Text = Recordset.Fields("InstallDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("ExpiryDate").Value) Then
                    ExpiryDate.Text = Recordset.Fields("ExpiryDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("UpgradeDate").Value) Then
                    UpgradeDate.Text = Recordset.Fields("UpgradeDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("AuditDate").Value) Then
                    AuditDate.Text = Recordset.Fields("AuditDate").Value
                End If
                If Not IsDBNull(Recordset.Fields("SupportRenewalDate").Value) Then
                    SupportRenewalDate.Text = Recordset.Fields("SupportRenewalDate").Value
                End If

                If Not IsDBNull(Recordset.Fields("StatusReason").Value) Then
                    ' The stored reason first replaces the placeholder text, so it shows even when
                    ' no list is fetched. If a status with non-blank text is selected, the list is
                    ' rebuilt: the stored reason at index 0, then every reason defined for that
                    ' status under the Software module, with i tracking the index of the item just
                    ' added. The stored reason can therefore appear both at the top and among the
                    ' fetched reasons.
                    StatusReason.Items(0).Text = Recordset.Fields("StatusReason").Value
                    If Not IsNothing(StatusReason.SelectedItem) Then
                        If Trim(Status.SelectedItem.Text) <> "" Then
                            Dim objStatusReasonList As Object
                            objStatusReasonList = CreateObject("BeldaLia.biz")
                            StatusReasonRecordset = objStatusReasonList.EAGet("StatusReason", "Reason", "EAModule = 'Software' AND Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            i = 1
                            StatusReason.Items.Clear()
                            StatusReason.Items.Add(Recordset.Fields("StatusReason").Value)
                            If StatusReasonRecordset.EOF = False Then
                                StatusReasonRecordset.MoveFirst()
                                Do While StatusReasonRecordset.EOF = False
                                    If Not IsDBNull(StatusReasonRecordset.Fields("Reason").Value) Then
                                        StatusReason.Items.Add(StatusReasonRecordset.Fields("Reason").Value)
                                        StatusReason.Items(i).Text = StatusReasonRecordset.Fields("Reason").Value
                                        i = i + 1
                                    End If
                                    StatusReasonRecordset.MoveNext()
                                Loop
                            End If
                            StatusReasonRecordset.Close()
                            objStatusReasonList = Nothing
                        End If
                    End If
                End If


                ' Tier1 is rebuilt for the record using the first fill's filter plus the record's
                ' own company, so a product tied to that company is offered even when the login is
                ' in no matching group. Appending an empty string to the company value turns a
                ' null into an empty string before quotes are doubled.
                Tier1.Items.Clear()
                If Tier1.Items.Count < 1 Then
                    Tier1.Items.Add("")
                    Dim objTier1 As Object
                    objTier1 = CreateObject("BeldaLia.biz", "")
                    StatusReasonRecordset = objTier1.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '' or Company = '" & Replace(Recordset.Fields("Company").Value & "", "'", "''") & "') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If StatusReasonRecordset.EOF = False Then
                        Do While StatusReasonRecordset.EOF = False
                            If Not IsDBNull(StatusReasonRecordset.Fields("Product").Value) Then
                                Tier1.Items.Add(New ListItem(StatusReasonRecordset.Fields("Product").Value, StatusReasonRecordset.Fields("Product").Value))
                            End If
                            StatusReasonRecordset.MoveNext()
                        Loop
                    End If
                    StatusReasonRecordset.Close()
                    objTier1 = Nothing
                End If
                ' Same placeholder technique as Publisher: item 0 of AssignedTo shows the stored
                ' value.
                If Not IsDBNull(Recordset.Fields("AssignedTo").Value) Then
                    AssignedTo.SelectedIndex = 0
                    AssignedTo.SelectedItem.Text = Recordset.Fields("AssignedTo").Value
                End If

                If Not IsDBNull(Recordset.Fields("Priority").Value) Then
                    Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Recordset.Fields("Priority").Value))
                End If

                If Not IsDBNull(Recordset.Fields("TagNumber").Value) Then
                    TagNumber.Text = Recordset.Fields("TagNumber").Value
                End If
                If Not IsDBNull(Recordset.Fields("SerialNumber").Value) Then
                    SerialNumber.Text = Recordset.Fields("SerialNumber").Value
                End If
                If Not IsDBNull(Recordset.Fields("PartNumber").Value) Then
                    PartNumber.Text = Recordset.Fields("PartNumber").Value
                End If
                If Not IsDBNull(Recordset.Fields("ModelNumber").Value) Then
                    ModelNumber.Text = Recordset.Fields("ModelNumber").Value
                End If
                If Not IsDBNull(Recordset.Fields("SoftwareID").Value) Then
                    SoftwareNumber.Text = Recordset.Fields("SoftwareID").Value
                End If

                ' This runs after the FindByValue selection above and leaves Priority on the
                ' relabeled blank first item, which shows the stored value.
                If Not IsDBNull(Recordset.Fields("Priority").Value) Then
                    Priority.SelectedIndex = 0
                    Priority.SelectedItem.Text = Recordset.Fields("Priority").Value
                End If
                ' The stored product is selected by value in the list just rebuilt; the version
                ' query below keys on it.
                If Not IsDBNull(Recordset.Fields("Tier1").Value) Then
                    Tier1.SelectedIndex = Tier1.Items.IndexOf(Tier1.Items.FindByValue(Recordset.Fields("Tier1").Value))
                End If
                If Not IsDBNull(Recordset.Fields("Tier2").Value) Then
                    SoftwareTier2 = Recordset.Fields("Tier2").Value
                End If
                If Not IsDBNull(Recordset.Fields("Tier3").Value) Then
                    SoftwareTier3 = Recordset.Fields("Tier3").Value
                End If
                If Not IsDBNull(Recordset.Fields("Tier4").Value) Then
                    SoftwareTier4 = Recordset.Fields("Tier4").Value
                End If
                ' With a record loaded, the save button is relabeled with the translated Modify
                ' text.
                SaveSoftware.Text = (Application.Item(Session("Language") & " Modify"))

                Dim FreshCompboxRecordset As New Recordset
                Dim miscObj As Object

                ' The location lists are rebuilt for the record in cascade order: the stored value
                ' first, then a blank, then the choices. A DropDownList with no explicit selection
                ' reports its first item as selected, so the stored value becomes the selection
                ' that each later query keys on. Example: a stored company Example Co gives the
                ' items Example Co, a blank, then all company names, and SelectedItem.Text is
                ' Example Co.
                Me.Company.Items.Clear()
                If Not IsDBNull(Recordset.Fields("Company").Value) Then
                    Me.Company.Items.Add(New ListItem(Recordset.Fields("Company").Value, Recordset.Fields("Company").Value))
                End If
                Me.Company.Items.Add(New ListItem("", ""))
                miscObj = CreateObject("BeldaLia.biz", "")
                FreshCompboxRecordset = miscObj.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If FreshCompboxRecordset.EOF = False Then
                    Do While FreshCompboxRecordset.EOF = False
                        ' Unlike the first fill, company items here use the name as both text and
                        ' value.
                        Me.Company.Items.Add(New ListItem(FreshCompboxRecordset.Fields("CompanyName").Value, FreshCompboxRecordset.Fields("CompanyName").Value))
                        FreshCompboxRecordset.MoveNext()
                    Loop
                End If
                FreshCompboxRecordset.Close()
                miscObj = Nothing
                ' Business units come from the selected company's name. When the record has no
                ' company, the blank is the first item and therefore the selection, so the units
                ' with no company are listed instead.
                Me.BusinessUnit.Items.Clear()
                If Not IsDBNull(Recordset.Fields("BusinessUnit").Value) Then
                    BusinessUnit.Items.Add(New ListItem(Recordset.Fields("BusinessUnit").Value, Recordset.Fields("BusinessUnit").Value))
                End If
                BusinessUnit.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.Company.SelectedItem) Then
                    If Not Trim(Me.Company.SelectedItem.Text) = "" Then
                        miscObj = CreateObject("BeldaLia.biz", "")
                        FreshCompboxRecordset = miscObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(Me.Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If FreshCompboxRecordset.EOF = False Then
                            Do While FreshCompboxRecordset.EOF = False
                                If Not IsDBNull(FreshCompboxRecordset.Fields("BusinessUnitName").Value) Then
                                    BusinessUnit.Items.Add(New ListItem(FreshCompboxRecordset.Fields("BusinessUnitName").Value, FreshCompboxRecordset.Fields("BusinessUnitName").Value))
                                End If
                                FreshCompboxRecordset.MoveNext()
                            Loop
                        End If
                        FreshCompboxRecordset.Close()
                        miscObj = Nothing
                    End If
                End If

                'Add in all the business units that don't have a company assigned to it
                If Trim(Me.Company.SelectedItem.Text) = "" Then
                    miscObj = CreateObject("BeldaLia.biz", "")
                    FreshCompboxRecordset = miscObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If FreshCompboxRecordset.EOF = False Then
                        Do While FreshCompboxRecordset.EOF = False
                            If Not IsDBNull(FreshCompboxRecordset.Fields("BusinessUnitName").Value) Then
                                BusinessUnit.Items.Add(New ListItem(FreshCompboxRecordset.Fields("BusinessUnitName").Value, FreshCompboxRecordset.Fields("BusinessUnitName").Value))
                            End If
                            FreshCompboxRecordset.MoveNext()
                        Loop
                    End If
                    FreshCompboxRecordset.Close()
                    miscObj = Nothing
                End If


                'added code to fill the Site data
                SoftwareSite.Items.Clear()
                ' Sites are collected from up to three queries whose results can overlap. They are
                ' the sites of the selected business unit, the sites of the selected company that
                ' have no business unit, and, only when company and unit are both blank, the sites
                ' tied to neither.
                If Not IsDBNull(Recordset.Fields("Site").Value) Then
                    SoftwareSite.Items.Add(New ListItem(Recordset.Fields("Site").Value, Recordset.Fields("Site").Value))
                End If
                SoftwareSite.Items.Add(New ListItem("", ""))
                If Not IsNothing(Me.BusinessUnit.SelectedItem) Then
                    If Not Trim(Me.BusinessUnit.SelectedItem.Text) = "" Then
                        miscObj = CreateObject("BeldaLia.biz", "")
                        FreshCompboxRecordset = miscObj.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(Me.BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If FreshCompboxRecordset.EOF = False Then
                            Do While FreshCompboxRecordset.EOF = False
                                If Not IsDBNull(FreshCompboxRecordset.Fields("SiteName").Value) And Not IsDBNull(FreshCompboxRecordset.Fields("SiteName").Value) Then
                                    SoftwareSite.Items.Add(New ListItem(FreshCompboxRecordset.Fields("SiteName").Value, FreshCompboxRecordset.Fields("SiteName").Value))
                                End If
                                FreshCompboxRecordset.MoveNext()
                            Loop
                        End If
                        FreshCompboxRecordset.Close()
                        miscObj = Nothing
                    End If
                End If
                If Not IsNothing(Me.Company.SelectedItem) Then
                    If (Not Trim(Me.Company.SelectedItem.Text) = "") Then
                        'Add all sites that belong to the Company, but don't belong to any Business Unit.
                        miscObj = CreateObject("BeldaLia.biz", "")
                        FreshCompboxRecordset = miscObj.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(Me.Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If FreshCompboxRecordset.EOF = False Then
                            Do While FreshCompboxRecordset.EOF = False
                                If Not IsDBNull(FreshCompboxRecordset.Fields("SiteName").Value) Then
                                    SoftwareSite.Items.Add(New ListItem(FreshCompboxRecordset.Fields("SiteName").Value, FreshCompboxRecordset.Fields("SiteName").Value))
                                End If
                                FreshCompboxRecordset.MoveNext()
                            Loop
                        End If
                        FreshCompboxRecordset.Close()
                        miscObj = Nothing
                    End If
                End If
                ' Both lists hold at least the blank item added above, so each has a first item
                ' for SelectedItem to report.
                If (Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "") Then
                    miscObj = CreateObject("BeldaLia.biz", "")
                    FreshCompboxRecordset = miscObj.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If FreshCompboxRecordset.EOF = False Then
                        Do While FreshCompboxRecordset.EOF = False
                            If Not IsDBNull(FreshCompboxRecordset.Fields("SiteName").Value) Then
                                SoftwareSite.Items.Add(New ListItem(FreshCompboxRecordset.Fields("SiteName").Value, FreshCompboxRecordset.Fields("SiteName").Value))
                            End If
                            FreshCompboxRecordset.MoveNext()
                        Loop
                    End If
                    FreshCompboxRecordset.Close()
                    miscObj = Nothing
                End If

                'Records where Site = '' or IsNull(Site) will appear liek duplicates, but that's okay!

                Organization.Items.Clear()
                ' Organizations follow the same shape: the stored value, a blank, the
                ' organizations of the selected site, and the fully unassigned organizations only
                ' when company, business unit and site are all blank.
                If Not IsDBNull(Recordset.Fields("Organization").Value) Then
                    Organization.Items.Add(New ListItem(Recordset.Fields("Organization").Value, Recordset.Fields("Organization").Value))
                End If
                Organization.Items.Add(New ListItem("", ""))


                If Not IsNothing(SoftwareSite.SelectedItem) Then
                    If Not Trim(SoftwareSite.SelectedItem.Text) = "" Then
                        miscObj = CreateObject("BeldaLia.biz", "")
                        FreshCompboxRecordset = miscObj.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(SoftwareSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If FreshCompboxRecordset.EOF = False Then
                            Do While FreshCompboxRecordset.EOF = False
                                If Not IsDBNull(FreshCompboxRecordset.Fields("OrganizationName").Value) Then
                                    Organization.Items.Add(New ListItem(FreshCompboxRecordset.Fields("OrganizationName").Value, FreshCompboxRecordset.Fields("OrganizationName").Value))
                                End If
                                FreshCompboxRecordset.MoveNext()
                            Loop
                        End If
                        FreshCompboxRecordset.Close()
                        miscObj = Nothing
                    End If
                End If
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" And Trim(SoftwareSite.SelectedItem.Text) = "" Then
                    miscObj = CreateObject("BeldaLia.biz", "")
                    FreshCompboxRecordset = miscObj.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If FreshCompboxRecordset.EOF = False Then
                        Do While FreshCompboxRecordset.EOF = False
                            If Not IsDBNull(FreshCompboxRecordset.Fields("OrganizationName").Value) Then
                                Organization.Items.Add(New ListItem(FreshCompboxRecordset.Fields("OrganizationName").Value, FreshCompboxRecordset.Fields("OrganizationName").Value))
                            End If
                            FreshCompboxRecordset.MoveNext()
                        Loop
                    End If
                    FreshCompboxRecordset.Close()
                    miscObj = Nothing
                End If
                ' Departments follow the same shape: those of the selected organization, or the
                ' fully unassigned ones when all four lists above are blank.
                Me.Department.Items.Clear()
                If Not IsDBNull(Recordset.Fields("Department").Value) Then
                    Me.Department.Items.Add(New ListItem(Recordset.Fields("Department").Value, Recordset.Fields("Department").Value))
                End If
                Me.Department.Items.Add(New ListItem("", ""))
                If Not IsNothing(Organization.SelectedItem) Then
                    If Not Trim(Organization.SelectedItem.Text) = "" Then
                        miscObj = CreateObject("BeldaLia.biz", "")
                        FreshCompboxRecordset = miscObj.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If FreshCompboxRecordset.EOF = False Then
                            Do While FreshCompboxRecordset.EOF = False
                                If Not IsDBNull(FreshCompboxRecordset.Fields("DepartmentName").Value) Then
                                    Me.Department.Items.Add(New ListItem(FreshCompboxRecordset.Fields("DepartmentName").Value, FreshCompboxRecordset.Fields("DepartmentName").Value))
                                End If
                                FreshCompboxRecordset.MoveNext()
                            Loop
                        End If
                        FreshCompboxRecordset.Close()
                        miscObj = Nothing
                    End If
                End If
                If Trim(Me.Company.SelectedItem.Text) = "" And Trim(Me.BusinessUnit.SelectedItem.Text) = "" And Trim(SoftwareSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                    miscObj = CreateObject("BeldaLia.biz", "")
                    FreshCompboxRecordset = miscObj.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If FreshCompboxRecordset.EOF = False Then
                        Do While FreshCompboxRecordset.EOF = False
                            If Not IsDBNull(FreshCompboxRecordset.Fields("DepartmentName").Value) Then
                                Me.Department.Items.Add(New ListItem(FreshCompboxRecordset.Fields("DepartmentName").Value, FreshCompboxRecordset.Fields("DepartmentName").Value))
                            End If
                            FreshCompboxRecordset.MoveNext()
                        Loop
                    End If
                    FreshCompboxRecordset.Close()
                    miscObj = Nothing
                End If

            End If
            ' The software recordset is closed whether or not a row was found; the version cascade
            ' below runs in either case.
            Recordset.Close()
            soft = Nothing

            ''start version level 1 to 4 select
            soft = CreateObject("BeldaLia.biz")
            ' Versions for the selected product are appended after Tier2's blank item, and the
            ' stored version is then selected by value. Each tier query uses the text selected in
            ' the tier above, so the three queries must keep this order. If the stored version is
            ' missing, SelectedIndex becomes -1 and the list reports its first item, the blank, so
            ' the platform query searches for an empty Version.
            Recordset = soft.EASelect("Select Distinct Version FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Do While Recordset.EOF = False
                    Tier2.Items.Add(New ListItem(Recordset.Fields("Version").Value, Recordset.Fields("Version").Value))
                    Recordset.MoveNext()
                Loop
                Tier2.SelectedIndex = Tier2.Items.IndexOf(Tier2.Items.FindByValue(SoftwareTier2))
            End If
            Recordset.Close()
            soft = Nothing
            soft = CreateObject("BeldaLia.biz")
            ' Platforms are filtered by the selected version text only; the stored Tier3 value is
            ' then selected if it is present.
            Recordset = soft.EASelect("Select DISTINCT Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Do While Recordset.EOF = False
                    Tier3.Items.Add(New ListItem(Recordset.Fields("Platform").Value, Recordset.Fields("Platform").Value))
                    Recordset.MoveNext()
                Loop
                Tier3.SelectedIndex = Tier3.Items.IndexOf(Tier3.Items.FindByValue(SoftwareTier3))
            End If
            Recordset.Close()
            soft = Nothing
            soft = CreateObject("BeldaLia.biz")
            ' DB values are filtered by the selected platform text only; the stored Tier4 value is
            ' then selected if it is present.
            Recordset = soft.EASelect("Select DISTINCT DB FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recordset.EOF = False Then
                Do While Recordset.EOF = False
                    Tier4.Items.Add(New ListItem(Recordset.Fields("DB").Value, Recordset.Fields("DB").Value))
                    Recordset.MoveNext()
                Loop
                Tier4.SelectedIndex = Tier4.Items.IndexOf(Tier4.Items.FindByValue(SoftwareTier4))
            End If
            Recordset.Close()
            soft = Nothing

            ' Reached on a first request for any record ID other than -1, whether or not a row was
            ' found; the delete button becomes usable.
            DeleteSoftware.Visible = True
            DeleteSoftware.Enabled = True
        End If
        
        ' Runs on every request that got this far, including postbacks.
        SetLoginView()


        ForceCat = Session("ForceCategorization")
        ' When the session's ForceCategorization is Enabled the four tier labels turn bold;
        ' otherwise their font is left as it is.
        If ForceCat = "Enabled" Then
            Tier1Label.Font.Bold = True
            Tier2Label.Font.Bold = True
            Tier3Label.Font.Bold = True
            Tier4Label.Font.Bold = True
        End If

        ' Normal exit, so the label below is reached only through On Error.
        Exit Sub

' Target of On Error GoTo. The handler ends here without output, leaving the page with whatever
' controls were filled before the error.
err_Renamed:
    End Sub

    ''' <summary>
    ''' Escapes a value for use inside a double-quoted VBScript string literal in the MsgBox scripts
    ''' above. Quotes are doubled first, so the quote characters added by the later replacements are
    ''' not doubled again. Each &lt; is joined in as Chr(60), so the value cannot form a closing
    ''' script tag in the markup. CR and LF are joined in as vbCr and vbLf because a VBScript
    ''' literal cannot span lines. Example: a"b&lt;c becomes a""b" &amp; Chr(60) &amp; "c.
    ''' </summary>
    Private Function VBScriptText(ByVal value As String) As String
        ' Nothing becomes an empty string, so the caller always gets text to concatenate.
        If value Is Nothing Then Return ""
        Return Replace(Replace(Replace(Replace(value, """", """"""), "<", """ & Chr(60) & """), vbCr, """ & vbCr & """), vbLf, """ & vbLf & """)
    End Function
End Class
