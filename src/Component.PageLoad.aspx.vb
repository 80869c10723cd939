' Builds the component edit form on every request. It first checks the login type and session,
' then fills the form's drop-down lists from the late-bound COM object made by CreateObject, which
' returns ADODB recordsets. On the first load of a requested component it checks, refreshes or
' takes a record lock. It then copies the stored row into the controls and rebuilds the Company,
' Business Unit, Site, Organization and Department lists around the stored values. The
' categorization tiers 2 to 4 are refilled on every request, each from the item selected in the
' tier above. Session keys such as RecordLockComponentIDTryAndGetLock, RecordLockComponentID,
' StartNewComponent and PreDefinedComponent carry state in from other pages and decide which steps
' run.
Imports System.Web
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class c
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The order of steps matters. Lists are filled before the record is loaded because the loader
    ''' rewrites item 0 of each list. The tier cascade reads the selected tier values that the
    ''' loader may have just set. RestoreDirtyData and the PreDefinedComponent block run last, so
    ''' what they set wins over earlier values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' One recordset variable serves every query in turn. Each block closes it before the next
        ' assignment, and the record load uses a second recordset so the component row stays open
        ' while the cascading lists are queried.
        Dim rs As ADODB.Recordset
        Dim objEAGet As Object
        Dim RecordLockComponentID As String
        Dim lcount As Integer
        ' Holds the requested component id copied from session. It is declared as Object, so the
        ' comparisons with 0 and the string concatenations below are late-bound.
        Dim RecordLockComponentIDTryAndGetLock, RecordLockResult As Object
        Dim objRecordLock As Object
        Dim RecordLockOwner As String
        Dim objRecordLockResult As String

        ' The error handler is armed only when tracing is off. With tracing on, a runtime error is
        ' not routed to HandleError and leaves this method instead.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        Else
            EditTraceLocal("Component_Edit_Page_Load")
        End If

        ' Contact logins are sent back to the console page; Response.Redirect with one argument
        ' ends the response, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage")) 'If the user is not a technician or admin, return to main menu.
        End If

        ErrorMessage.Text = "" 'Get Rid of any previous error messages
        ' An LCID of 0 is treated as unset, and the session locale is then left as it is.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' A missing LoggedIn key means the session expired, and the login page is told so through
        ' the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If Not StillLoggedIn() Then Response.Redirect("Login.aspx")

        ' Tooltips and translation are applied only on the first request; on postback the controls
        ' keep them through view state.
        If Page.IsPostBack = False Then
            LoadToolTips()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        If Not (IsNothing(Session("CurrentComponent"))) Then
            ' The caption is looked up in Application under the language name followed by "
            ' Component", so each language needs its own key; the current component name is
            ' appended when one is held in session.
            ComponentsLabel.Text = Application(Session("Language") & " Component") & " " & Session("CurrentComponent")
        Else
            ComponentsLabel.Text = Application(Session("Language") & " Component")
        End If

        If Not (IsNothing(Session("RecordLockComponentID"))) Then
            RecordLockComponentID = Session("RecordLockComponentID")
        Else
            RecordLockComponentID = ""
        End If

        ' Each list below is filled only while it is empty. On postback, view state brings the
        ' items back, so the queries are skipped.
        rs = New ADODB.Recordset
        'Populate AssetID Drop Down List
        If (AssetID.Items.Count < 1) Then
            ' Item 0 is a blank entry, so the first visible choice is empty and the record loader
            ' can overwrite item 0 later.
            AssetID.Items.Clear()
            AssetID.Items.Add(" ")

            objEAGet = CreateObject("BeldaLia.biz")
            ' Asks for Asset rows with AssetID above zero, at most 99999 rows ordered by Asset,
            ' passing the login type, login id and session id along with the query.
            rs = (objEAGet.EAGet("Asset", "AssetID, Asset, AssetName", "AssetID > 0", 99999, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID))
            If Not (rs.EOF) Then
                rs.MoveFirst()
            End If

            Do While Not (rs.EOF)

                ' A ListItem built from text alone uses that text as its value too, so the asset
                ' name is both shown and posted back.
                AssetID.Items.Add(New ListItem(rs.Fields("Asset").Value))
                rs.MoveNext()

            Loop

            ' The COM reference is dropped after each query, and a new instance is created for the
            ' next one.
            rs.Close()
            objEAGet = Nothing
        End If

        'Populate Status Drop Down List
        If (Status.Items.Count < 1) Then

            Status.Items.Add(" ")

            objEAGet = CreateObject("BeldaLia.biz")
            ' Statuses come from a dedicated list call for the Component module rather than the
            ' generic table query.
            rs = (objEAGet.getStatusList("Component", Session("LoginType"), Session("LoginID"), Session.SessionID))
            If Not (rs.EOF) Then
                rs.MoveFirst()
            End If

            Do While Not (rs.EOF)
                Status.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()

            Loop

            rs.Close()
            objEAGet = Nothing
        End If

        'Populate Status Reason Drop Down List
        If ((StatusReason.Items.Count < 1) And (StatusReason.Items.Count < 1)) Then
            ' Status Reason gets only its blank item here. It stays that way unless the record
            ' loader writes a stored reason into item 0.
            StatusReason.Items.Add("")
        End If

        'Populate Impact Drop Down List
        If (Impact.Items.Count < 1) Then
            Impact.Items.Add(" ")
            objEAGet = CreateObject("BeldaLia.biz")
            ' Impacts are limited to those tagged for the Component module and ordered by
            ' ImpactID, not by name.
            rs = (objEAGet.EAGet("Impact", "Impact", "EAModule='Component'", 9999, "ImpactID", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    Impact.Items.Add(New ListItem(rs.Fields("Impact").Value, rs.Fields("Impact").Value))
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If

        'Populate Priority Drop Down List
        If (Priority.Items.Count < 1) Then

            Priority.Items.Add("")
            objEAGet = CreateObject("BeldaLia.biz")
            rs = objEAGet.getPriorityList("Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not (rs.EOF) Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    ' Shows the priority value but posts back the PriorityID.
                    Priority.Items.Add(New ListItem(rs.Fields("PriorityValue").Value, rs.Fields("PriorityID").Value))
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If

        If (ComponentClass.Items.Count < 1) Then
            ComponentClass.Items.Add("")
            'Populate Component Class Drop Down List
            objEAGet = CreateObject("BeldaLia.biz")
            ' Classes for the Component module; rows with a null Class are skipped below, so the
            ' list can hold fewer items than rows returned.
            rs = (objEAGet.EAGet("Class", "Class", "EAModule='Component'", 9999, "Class", Session("LoginType"), Session("LoginID"), Session.SessionID))
            If Not rs.EOF Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    If Not IsDBNull(rs.Fields("Class").Value) Then
                        ComponentClass.Items.Add(New ListItem(rs.Fields("Class").Value))
                    End If
                    rs.MoveNext()

                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If

        ' Type has no source query here; it holds only the blank item until a stored type is
        ' written into item 0.
        If (Type.Items.Count < 1) Then
            Type.Items.Add("")
        End If

        'Populate Manufacturer Name Drop Down List
        If (MfgName.Items.Count < 1) Then
            MfgName.Items.Add("")

            objEAGet = CreateObject("BeldaLia.biz")
            ' The "1=1" filter returns every company. Manufacturer, Supplier and Company each run
            ' this same query separately.
            rs = objEAGet.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then

                Do While Not rs.EOF
                    ' Manufacturer items carry the company name as both text and value.
                    MfgName.Items.Add(New ListItem(rs.Fields("CompanyName").Value))
                    rs.MoveNext()

                Loop
            End If

            rs.Close()
            objEAGet = Nothing

        End If

        'Populate Supplier Drop Down List
        If (SupplierName.Items.Count < 1) Then
            SupplierName.Items.Add("")

            objEAGet = CreateObject("BeldaLia.biz")
            rs = objEAGet.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then

                Do While Not rs.EOF

                    SupplierName.Items.Add(New ListItem(rs.Fields("CompanyName").Value))
                    rs.MoveNext()

                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If

        'Populate Company Drop Down List
        If (Company.Items.Count < 1) Then
            Company.Items.Add(New ListItem("", ""))

            objEAGet = CreateObject("BeldaLia.biz")
            rs = objEAGet.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not rs.EOF Then

                Do While Not rs.EOF

                    ' Unlike the manufacturer and supplier lists, Company posts back the
                    ' CompanyID. Loading a stored record later rebuilds this list with names as
                    ' values.
                    Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                    rs.MoveNext()

                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If

        'Populate Business Unit Drop Down List
        If Not (Page.IsPostBack) Then

            ' These four organisational lists are rebuilt from scratch on each first load and left
            ' to view state on postback. The blank entry at index 0 is given the value 0.
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0

            ' lcount tracks the index of the last added item. Index 0 is the blank, so the first
            ' row lands at 1.
            lcount = 0

            objEAGet = CreateObject("BeldaLia.biz")
            ' Lists only business units not tied to a company (CompanyID 0 or null), ordered by
            ' name.
            rs = (objEAGet.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    If Not (IsDBNull(rs.Fields("BusinessUnitName").Value)) Then

                        ' lcount rises only for rows with a non-null name, so it stays aligned
                        ' with the item just added. For example, with rows named A, null and C, A
                        ' goes to index 1, the null row is skipped and C goes to index 2.
                        lcount = lcount + 1
                        BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(lcount).Text = rs.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(lcount).Value = rs.Fields("BusinessUnitID").Value

                    End If
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If 'Not Page.IsPostBack

        ' If a postback brings back no items, a single blank with value 0 is added so later code
        ' that reads the list still finds an entry.
        If (BusinessUnit.Items.Count < 1) Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        'Populate Site Drop Down List
        If Not (Page.IsPostBack) Then

            ComponentSite.Items.Clear()
            ComponentSite.Items.Add(" ")
            ComponentSite.Items(0).Text = " "
            ComponentSite.Items(0).Value = 0

            lcount = 0

            objEAGet = CreateObject("BeldaLia.biz")
            ' Sites not tied to either a business unit or a company, each selected by its
            ' 0-or-null id.
            rs = (objEAGet.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    If Not (IsDBNull(rs.Fields("SiteName").Value)) Then

                        lcount = lcount + 1
                        ComponentSite.Items.Add(rs.Fields("SiteName").Value)
                        ComponentSite.Items(lcount).Text = rs.Fields("SiteName").Value
                        ComponentSite.Items(lcount).Value = rs.Fields("SiteID").Value

                    End If
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If 'Not Page.IsPostBack

        If (ComponentSite.Items.Count < 1) Then
            ComponentSite.Items.Add(New ListItem(" ", 0))
        End If

        'Populate Organization Drop Down List
        If Not (Page.IsPostBack) Then

            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0

            lcount = 0

            objEAGet = CreateObject("BeldaLia.biz")
            ' Organizations with no site, business unit or company, following the same 0-or-null
            ' rule as the lists above.
            rs = (objEAGet.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    If Not (IsDBNull(rs.Fields("OrganizationName").Value)) Then

                        lcount = lcount + 1
                        Organization.Items.Add(rs.Fields("OrganizationName").Value)
                        Organization.Items(lcount).Text = rs.Fields("OrganizationName").Value
                        Organization.Items(lcount).Value = rs.Fields("OrganizationID").Value

                    End If
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If 'Not Page.IsPostBack

        If (Organization.Items.Count < 1) Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If


        If Not (Page.IsPostBack) Then

            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0

            lcount = 0

            objEAGet = CreateObject("BeldaLia.biz")
            ' Departments with no company, business unit, site or organization.
            rs = (objEAGet.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                rs.MoveFirst()

                Do While Not (rs.EOF)
                    If Not (IsDBNull(rs.Fields("DepartmentName").Value)) Then

                        lcount = lcount + 1
                        Department.Items.Add(rs.Fields("DepartmentName").Value)
                        Department.Items(lcount).Text = rs.Fields("DepartmentName").Value
                        Department.Items(lcount).Value = rs.Fields("DepartmentID").Value

                    End If
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If 'Not Page.IsPostBack


        If (Department.Items.Count < 1) Then
            Department.Items.Add(New ListItem(" ", 0))
        End If

        If (AssignedTo.Items.Count < 1) Then
            'Populate Assigned To, & opened By Drop Down Lists
            AssignedTo.Items.Add(" ")
            objEAGet = CreateObject("BeldaLia.biz")

            If (Session("LoginType") = "Contact") Then
                'Persuant to bug 1877, Only want to allow contacts to re-assign to themselves
                rs = objEAGet.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                ' Everyone other than a Contact login gets the full contact list.
                rs = (objEAGet.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID))
            End If
            ' Sorts the returned recordset by ContactID so the drop-down lists contact ids in
            ' ascending order.
            rs.Sort = "ContactID Asc"

            If Not (rs.EOF) Then
                rs.MoveFirst()
            End If

            Do While Not (rs.EOF)
                ' Only the ContactID is shown and posted; no display name is used.
                AssignedTo.Items.Add(New ListItem(rs.Fields("ContactID").Value))
                rs.MoveNext()
            Loop

            rs.Close()
            objEAGet = Nothing
        End If


        If (Supported.Items.Count < 1) Then
            'Populate Supported Drop Down List
            Supported.Items.Add("")
            objEAGet = CreateObject("BeldaLia.biz")
            ' Supported values for the Component module; each value is both text and value.
            rs = (objEAGet.EAGet("Supported", "Supported", "EAModule='Component'", 99999, "Supported", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                Do While Not (rs.EOF)
                    Supported.Items.Add(New ListItem(rs.Fields("Supported").Value))
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If

        'Populate Ownership Type Drop Down List
        If (OwnershipType.Items.Count < 1) Then
            OwnershipType.Items.Add("")
            objEAGet = CreateObject("BeldaLia.biz")
            ' Ownership types for the Component module, filled the same way as Supported.
            rs = (objEAGet.EAget("OwnershipType", "OwnershipType", "EAModule='Component'", 99999, "OwnershipType", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then
                Do While Not (rs.EOF)
                    OwnershipType.Items.Add(New ListItem(rs.Fields("OwnershipType").Value))
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing
        End If


        'Populate Tier 1
        If (Tier1.Items.Count < 1) Then
            Tier1.Items.Add("")
            objEAGet = CreateObject("BeldaLia.biz")
            ' The Group by is appended inside the filter text, so each Product appears once. The
            ' rows are limited to Asset-module or untagged categorizations whose Company is empty
            ' or is a group the login id belongs to; quotes in the login id are doubled before
            ' they go into the query text.
            rs = (objEAGet.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not rs.EOF Then
                Do While Not (rs.EOF)
                    If Not (IsDBNull(rs.Fields("Product").Value)) Then
                        ' Null Product rows are skipped, and each product is both text and value,
                        ' which the Tier2 query below relies on when it matches on the selected
                        ' text.
                        Tier1.Items.Add(New ListItem(rs.Fields("Product").Value, rs.Fields("Product").Value))
                    End If
                    rs.MoveNext()
                Loop
            End If

            rs.Close()
            objEAGet = Nothing

        End If

        ' Tiers 2 to 4 start with a blank only; they are filled further down from the tier above
        ' on every request.
        If (Tier2.Items.Count < 1) Then
            Tier2.Items.Add("")
        End If
        If (Tier3.Items.Count < 1) Then
            Tier3.Items.Add("")
        End If
        If (Tier4.Items.Count < 1) Then
            Tier4.Items.Add("")
        End If

        ' A second Supported fill that runs only if the list is still empty at this point.
        If (Supported.Items.Count < 1) Then
            Supported.Items.Add("")
            objEAGet = CreateObject("BeldaLia.biz")
            rs = (objEAGet.EAget("Supported", "Supported", "EAModule='Component'", 99999, "Supported", Session("LoginType"), Session("LoginID"), Session.SessionID))
            If Not (rs.EOF) Then
                Do While Not (rs.EOF)
                    Supported.Items.Add(New ListItem(rs.Fields("Supported").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            objEAGet = Nothing
        End If

        SetLoginView()

        ' A pending new-component request is consumed here. The flag is reset to "False" so the
        ' form is cleared only once, and both the fields and any saved unsaved input are wiped.
        If Session("StartNewComponent") = "True" Then
            Session.Remove("StartNewComponent")
            Session.Add("StartNewComponent", "False")
            ClearData()
            ClearDirtyData()
        End If

        ' -1 in the requested id is used as the expired-licence signal. A client-side message
        ' script is written into the ErrorMessage literal, and the method returns before any
        ' record is locked or loaded.
        If (Session("RecordLockComponentIDTryAndGetLock") = -1) Then
            'The License has Expired

            'Used an ErrorMessage literal instead of MsgBox function to rectify bug 1559
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current License has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        End If

        ' The lock and load path runs only on the first request, and only when some page has put a
        ' requested id into session.
        If Not (IsNothing(Session("RecordLockComponentIDTryAndGetLock"))) And Not (Page.IsPostBack) Then

            'RecordLock is Enabled
            RecordLockComponentIDTryAndGetLock = Session("RecordLockComponentIDTryAndGetLock")
            ' The lock is taken in the name of the current login id.
            RecordLockOwner = Session("LoginID")

            If Not (IsNothing(Session("RecordLockComponentID"))) Then
                'Delete any record locks held by the user on an open Component
                objRecordLock = CreateObject("BeldaLia.biz")
                ' Releases this user's Component locks on the component still named in
                ' RecordLockComponentID before a new lock is sought; quotes in the login id are
                ' doubled.
                RecordLockResult = objRecordLock.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockComponentID") & " And EAModule = 'Component' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordLock = Nothing
            End If

            ' Only positive ids go through locking; the row load below runs whatever the lock
            ' outcome.
            If RecordLockComponentIDTryAndGetLock > 0 Then

                objRecordLock = CreateObject("BeldaLia.biz")
                'Get Lock Owner
                objRecordLockResult = (objRecordLock.checkRecordLock(RecordLockComponentIDTryAndGetLock, "Component", Session("LoginType"), Session("LoginID"), Session.SessionID))
                objRecordLock = Nothing

                ' Someone other than this user holds the lock. The user is told the owner's id and
                ' the form is switched to read-only.
                If objRecordLockResult <> "False" And objRecordLockResult <> Session("LoginID") Then

                    'Used an ErrorMessage literal instead of MsgBox function to rectify bug 1559
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Component is currently locked. You will not be able to make changes to this Component.") & " " & Application(Session("Language") & " The Lock Owner is") & " " & objRecordLockResult & "."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    ' The id is still stored even in read-only mode, so the tabs below are enabled
                    ' and other pages know which component is open.
                    Session.Remove("RecordLockComponentID")
                    Session.Add("RecordLockComponentID", RecordLockComponentIDTryAndGetLock)

                    LockComponent()

                Else

                    ' When this user already holds the lock, it is deleted and then taken again by
                    ' getRecordLock below, which renews it rather than leaving the old one in
                    ' place.
                    If objRecordLockResult = Session("LoginID") Then
                        'Got the Lock, current, therefore, retain it 
                        objRecordLock = CreateObject("BeldaLia.biz")
                        'Delete That Lock
                        RecordLockResult = objRecordLock.deleteRecordLock(RecordLockComponentIDTryAndGetLock, "Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        objRecordLock = Nothing
                    End If

                    objRecordLock = CreateObject("BeldaLia.biz")
                    'Get the Record Lock, either Begin a Record Lock, or to leave it intact.
                    RecordLockResult = (objRecordLock.getRecordLock(RecordLockComponentIDTryAndGetLock, RecordLockOwner, "Component", Session("LoginType"), Session("LoginID"), Session.SessionID))

                    objRecordLock = Nothing

                    ' Failing to get the lock has the same effect as finding another owner: the
                    ' component opens read-only.
                    If RecordLockResult = False Then
                        'Not able to get the Lock, Open in Read Only Mode
                        Session.Remove("RecordLockComponentID")
                        Session.Add("RecordLockComponentID", RecordLockComponentIDTryAndGetLock)

                        LockComponent()

                        'Used an ErrorMessage literal instead of MsgBox function to rectify bug 1559
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Component is currently locked. You will not be able to make any changes to this Component.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    Else
                        'Able to Get the Lock
                        Session.Remove("RecordLockComponentID")
                        Session.Add("RecordLockComponentID", RecordLockComponentIDTryAndGetLock)

                    End If

                End If
            End If

            objEAGet = CreateObject("BeldaLia.biz")
            ' Loads the requested component row by its id, which is quoted as text in the filter.
            rs = (objEAGet.EAGet("Component", "*", "ComponentID='" & RecordLockComponentIDTryAndGetLock & "'", 99999, "ComponentID", Session("LoginType"), Session("LoginID"), Session.SessionID))

            If Not (rs.EOF) Then

                If Not (IsNothing(rs.Fields("ComponentID").Value)) Then
                    ' DBID keeps the database key, while the ComponentID text box shows the
                    ' component's name.
                    DBID.Text = rs.Fields("ComponentID").Value
                End If

                If Not (IsDBNull(rs.Fields("Component").Value)) Then
                    ' The loaded name also becomes the session's current component and replaces
                    ' the page caption set earlier.
                    ComponentID.Text = (rs.Fields("Component").Value)

                    Session.Remove("CurrentComponent")
                    Session.Add("CurrentComponent", ComponentID.Text)

                    ComponentsLabel.Text = Session("CurrentComponent")
                End If

                If Not (IsDBNull(rs.Fields("Comments").Value)) Then
                    Comment.Text = rs.Fields("Comments").Value
                End If

                If Not (IsDBNull(rs.Fields("SerialNumber").Value)) Then
                    SerialNumber.Text = rs.Fields("SerialNumber").Value
                End If

                If Not (IsDBNull(rs.Fields("Model").Value)) Then
                    Model.Text = rs.Fields("Model").Value
                End If

                If Not (IsDBNull(rs.Fields("TagNumber").Value)) Then
                    TagNumber.Text = rs.Fields("TagNumber").Value
                End If

                If Not (IsDBNull(rs.Fields("ReceivedDate").Value)) Then
                    ReceivedDate.Text = rs.Fields("ReceivedDate").Value
                End If

                If Not (IsDBNull(rs.Fields("AvailabilityDate").Value)) Then
                    AvailabilityDate.Text = rs.Fields("AvailabilityDate").Value
                End If

                If Not (IsDBNull(rs.Fields("DeployedDate").Value)) Then
                    DeployedDate.Text = rs.Fields("DeployedDate").Value
                End If

                If Not (IsDBNull(rs.Fields("ReturnDate").Value)) Then
                    ReturnDate.Text = rs.Fields("ReturnDate").Value
                End If

                If Not (IsDBNull(rs.Fields("DisposalDate").Value)) Then
                    DisposalDate.Text = rs.Fields("DisposalDate").Value
                End If

                If Not (IsDBNull(rs.Fields("AuditDate").Value)) Then
                    AuditDate.Text = rs.Fields("AuditDate").Value
                End If

                If Not (IsDBNull(rs.Fields("ComponentName").Value)) Then
                    ComponentName.Text = rs.Fields("ComponentName").Value
                End If

                If Not (IsDBNull(rs.Fields("Location").Value)) Then
                    Location.Text = rs.Fields("Location").Value
                End If

                If Not (IsDBNull(rs.Fields("PartNumber").Value)) Then
                    PartNumber.Text = rs.Fields("PartNumber").Value
                End If

                If Not (IsDBNull(rs.Fields("Version").Value)) Then
                    Version.Text = rs.Fields("Version").Value
                End If

                If Not (IsDBNull(rs.Fields("MfgName").Value)) Then
                    ' This renames the selected item, which on first load is the blank at index 0,
                    ' rather than selecting a matching entry. The stored manufacturer therefore
                    ' shows while the list's other entries stay unchanged.
                    MfgName.SelectedItem.Text = rs.Fields("MfgName").Value
                End If

                If Not (IsDBNull(rs.Fields("Supplier").Value)) Then
                    SupplierName.SelectedItem.Text = rs.Fields("Supplier").Value
                End If

                If Not (IsDBNull(rs.Fields("Submitter").Value)) Then
                    Submitter.Text = rs.Fields("Submitter").Value
                End If

                If Not (IsDBNull(rs.Fields("CreateDate").Value)) Then
                    SubmitDate.Text = rs.Fields("CreateDate").Value
                End If

                If Not (IsDBNull(rs.Fields("LastModifiedBy").Value)) Then
                    LastModifiedBy.Text = rs.Fields("LastModifiedBy").Value
                End If

                If Not (IsDBNull(rs.Fields("LastModifiedDate").Value)) Then
                    LastModifiedDate.Text = rs.Fields("LastModifiedDate").Value
                End If

                If Not (IsDBNull(rs.Fields("Tier1").Value)) Then
                    ' A blank is appended and item 0 is then renamed to the stored value, so the
                    ' stored value becomes the first, default item and a blank stays at the end.
                    ' For example, ["", "A", "B"] with a stored "B" becomes ["B", "A", "B", ""].
                    Tier1.Items.Add("")
                    Tier1.Items(0).Text = rs.Fields("Tier1").Value
                End If

                If Not (IsDBNull(rs.Fields("Tier2").Value)) Then
                    Tier2.Items.Add("")
                    Tier2.Items(0).Text = rs.Fields("Tier2").Value
                End If

                If Not (IsDBNull(rs.Fields("Tier3").Value)) Then
                    Tier3.Items.Add("")
                    Tier3.Items(0).Text = rs.Fields("Tier3").Value
                End If

                If Not (IsDBNull(rs.Fields("Tier4").Value)) Then
                    Tier4.Items.Add("")
                    Tier4.Items(0).Text = rs.Fields("Tier4").Value
                End If

                If Not (IsDBNull(rs.Fields("ComponentAssetID").Value)) Then
                    AssetID.SelectedItem.Text = rs.Fields("ComponentAssetID").Value
                End If

                If Not (IsDBNull(rs.Fields("Status").Value)) Then
                    ' Item 0 is overwritten in both text and value and then selected. This relies
                    ' on every such list having been given a leading item above.
                    Status.Items(0).Text = rs.Fields("Status").Value
                    Status.Items(0).Value = rs.Fields("Status").Value
                    Status.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("StatusReason").Value)) Then
                    StatusReason.Items(0).Text = rs.Fields("StatusReason").Value
                    StatusReason.Items(0).Value = rs.Fields("StatusReason").Value
                    StatusReason.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("Impact").Value)) Then
                    Impact.Items(0).Text = rs.Fields("Impact").Value
                    Impact.Items(0).Value = rs.Fields("Impact").Value
                    Impact.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("Priority").Value)) Then
                    Priority.Items(0).Text = rs.Fields("Priority").Value
                    Priority.Items(0).Value = rs.Fields("Priority").Value
                    Priority.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("Class").Value)) Then
                    ComponentClass.Items(0).Text = rs.Fields("Class").Value
                    ComponentClass.Items(0).Value = rs.Fields("Class").Value
                    ComponentClass.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("Type").Value)) Then
                    Type.Items(0).Text = rs.Fields("Type").Value
                    Type.Items(0).Value = rs.Fields("Type").Value
                    Type.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("Supported").Value)) Then
                    Supported.Items(0).Text = rs.Fields("Supported").Value
                    Supported.Items(0).Value = rs.Fields("Supported").Value
                    Supported.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("OwnershipType").Value)) Then
                    OwnershipType.Items(0).Text = rs.Fields("OwnershipType").Value
                    OwnershipType.Items(0).Value = rs.Fields("OwnershipType").Value
                    OwnershipType.SelectedIndex = 0
                End If

                If Not (IsDBNull(rs.Fields("AssignedTo").Value)) Then
                    'Populate Assigned To, & opened By Drop Down Lists
                    If (AssignedTo.Items.Count > 0) Then
                        AssignedTo.SelectedIndex = 0
                        AssignedTo.SelectedItem.Text = rs.Fields("AssignedTo").Value
                    Else
                        AssignedTo.Items.Add(rs.Fields("AssignedTo").Value)
                        AssignedTo.Items.Add("")
                    End If
                End If

                ' The save button caption becomes the localized "Modify", looked up in Application
                ' by the language prefix.
                SaveComponent.Text = Application(Session("Language") & " Modify")

                ' A separate recordset is used so rs keeps the component row while the dependent
                ' lists are queried.
                Dim rs2 As New ADODB.Recordset

                'Populate Company Drop Down List

                Company.Items.Clear()

                If Not (IsDBNull(rs.Fields("Company").Value)) Then
                    Company.Items.Add(New ListItem(rs.Fields("Company").Value, rs.Fields("Company").Value))
                End If

                Company.Items.Add(New ListItem("", ""))

                objEAGet = CreateObject("BeldaLia.biz")
                rs2 = objEAGet.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If Not rs2.EOF Then

                    Do While Not rs2.EOF

                        Company.Items.Add(New ListItem(rs2.Fields("CompanyName").Value, rs2.Fields("CompanyName").Value))
                        rs2.MoveNext()

                    Loop
                End If

                rs2.Close()
                objEAGet = Nothing

                'Populate Business Unit Drop Down List
                BusinessUnit.Items.Clear()

                ' Each dependent list repeats the same pattern: the stored value first, then a
                ' blank, then choices narrowed by the list above it.
                If Not (IsDBNull(rs.Fields("BusinessUnit").Value)) Then
                    BusinessUnit.Items.Add(New ListItem(rs.Fields("BusinessUnit").Value, rs.Fields("BusinessUnit").Value))
                End If

                BusinessUnit.Items.Add(New ListItem("", ""))

                ' The selected company is the stored one placed at index 0, or the blank when the
                ' record has none; business units are then limited to that company's name.
                If Not IsNothing(Company.SelectedItem) Then
                    If Not Trim(Company.SelectedItem.Text) = "" Then

                        objEAGet = CreateObject("BeldaLia.biz")
                        rs2 = objEAGet.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If Not rs2.EOF Then

                            Do While Not rs2.EOF
                                If Not (IsDBNull(rs2.Fields("BusinessUnitName").Value)) Then
                                    BusinessUnit.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitName").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If

                        rs2.Close()
                        objEAGet = Nothing

                    End If
                End If

                ' With no company, only business units that have no company are offered. Company
                ' always holds at least the blank item, so SelectedItem exists here.
                If Trim(Company.SelectedItem.Text) = "" Then

                    objEAGet = CreateObject("BeldaLia.biz")
                    rs2 = objEAGet.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If Not rs2.EOF Then

                        Do While Not rs2.EOF
                            If Not (IsDBNull(rs2.Fields("BusinessUnitName").Value)) Then
                                BusinessUnit.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitName").Value))
                            End If
                            rs2.MoveNext()
                        Loop
                    End If

                    rs2.Close()
                    objEAGet = Nothing


                End If

                'Populate Site Drop Down List
                ComponentSite.Items.Clear()

                If Not (IsDBNull(rs.Fields("Site").Value)) Then
                    ComponentSite.Items.Add(New ListItem(rs.Fields("Site").Value, rs.Fields("Site").Value))
                End If

                ComponentSite.Items.Add(New ListItem("", ""))

                ' Sites belonging to the selected business unit, matched by name with quotes
                ' doubled.
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then

                        objEAGet = CreateObject("BeldaLia.biz")
                        rs2 = objEAGet.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If Not rs2.EOF Then

                            Do While Not rs2.EOF
                                If (Not IsDBNull(rs2.Fields("SiteName").Value)) And (Not IsDBNull(rs2.Fields("SiteName").Value)) Then
                                    ComponentSite.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If

                        rs2.Close()
                        objEAGet = Nothing
                    End If
                End If

                ' Sites attached to the company directly, with no business unit, are added as
                ' well. A record with both values set therefore offers both groups.
                If Not IsNothing(Company.SelectedItem) Then
                    If Not Trim(Company.SelectedItem.Text) = "" Then

                        objEAGet = CreateObject("BeldaLia.biz")
                        rs2 = objEAGet.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If Not rs2.EOF Then

                            Do While Not rs2.EOF
                                If Not IsDBNull(rs2.Fields("SiteName").Value) Then
                                    ComponentSite.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                                End If
                                rs2.MoveNext()
                            Loop

                        End If
                        rs2.Close()
                        objEAGet = Nothing
                    End If
                End If

                ' Only when both company and business unit are blank are unassigned sites listed.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then

                    objEAGet = CreateObject("BeldaLia.biz")
                    rs2 = objEAGet.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If Not rs2.EOF Then

                        Do While Not rs2.EOF
                            If Not IsDBNull(rs2.Fields("SiteName").Value) Then
                                ComponentSite.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                            End If
                            rs2.MoveNext()
                        Loop

                    End If
                    rs2.Close()
                    objEAGet = Nothing


                End If

                'Populate Organization Drop Down List
                Organization.Items.Clear()

                If Not (IsDBNull(rs.Fields("Organization").Value)) Then
                    Organization.Items.Add(New ListItem(rs.Fields("Organization").Value, rs.Fields("Organization").Value))
                End If

                Organization.Items.Add(New ListItem("", ""))

                ' Organizations belonging to the selected site.
                If Not IsNothing(ComponentSite.SelectedItem) Then
                    If Not Trim(ComponentSite.SelectedItem.Text) = "" Then

                        objEAGet = CreateObject("BeldaLia.biz")
                        rs2 = objEAGet.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(ComponentSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If Not rs2.EOF Then

                            Do While Not rs2.EOF
                                If Not (IsDBNull(rs2.Fields("OrganizationName").Value)) Then
                                    Organization.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationName").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If

                        rs2.Close()
                        objEAGet = Nothing
                    End If
                End If

                ' Unassigned organizations are offered only when company, business unit and site
                ' are all blank.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ComponentSite.SelectedItem.Text) = "" Then

                    objEAGet = CreateObject("BeldaLia.biz")
                    rs2 = objEAGet.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If Not rs2.EOF Then

                        Do While Not rs2.EOF
                            If Not (IsDBNull(rs2.Fields("OrganizationName").Value)) Then
                                Organization.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationName").Value))
                            End If
                            rs2.MoveNext()
                        Loop

                    End If
                    rs2.Close()
                    objEAGet = Nothing

                End If

                Department.Items.Clear()

                If Not (IsDBNull(rs.Fields("Department").Value)) Then
                    Department.Items.Add(New ListItem(rs.Fields("Department").Value, rs.Fields("Department").Value))
                End If

                Department.Items.Add(New ListItem("", ""))


                ' Departments belonging to the selected organization.
                If Not IsNothing(Organization.SelectedItem) Then
                    If Not Trim(Organization.SelectedItem.Text) = "" Then

                        objEAGet = CreateObject("BeldaLia.biz")
                        rs2 = objEAGet.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        If Not rs2.EOF Then

                            Do While Not rs2.EOF
                                If Not (IsDBNull(rs2.Fields("DepartmentName").Value)) Then
                                    Department.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentName").Value))
                                End If
                                rs2.MoveNext()
                            Loop
                        End If

                        rs2.Close()
                        objEAGet = Nothing

                    End If
                End If

                ' Unassigned departments need every level above to be blank.
                If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(ComponentSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then

                    objEAGet = CreateObject("BeldaLia.biz")
                    rs2 = objEAGet.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If Not rs2.EOF Then

                        Do While Not rs2.EOF
                            If Not (IsDBNull(rs2.Fields("DepartmentName").Value)) Then
                                Department.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentName").Value))
                            End If
                            rs2.MoveNext()
                        Loop

                    End If
                    rs2.Close()
                    objEAGet = Nothing
                End If
            End If

            ' Closes the component row; the COM object reference is dropped as well.
            rs.Close()
            objEAGet = Nothing
        End If

        objEAGet = CreateObject("BeldaLia.biz")
        ' Runs on every request. Tier2 gets the versions of the categorization whose Product
        ' equals the selected Tier1 text, so it follows whatever Tier1 shows after loading or a
        ' postback.
        rs = (objEAGet.EAget("Categorizations", "Version, CategorizationID, EAModule", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "'", 99999, "Version", Session("LoginType"), Session("LoginID"), Session.SessionID))
        If Not rs.EOF Then
            Do While Not (rs.EOF)

                ' FindByValue stops duplicates: many categorization rows share a version, and
                ' items restored from view state would otherwise be added again on each postback.
                If Tier2.Items.FindByValue(rs.Fields("Version").Value) Is Nothing Then
                    Tier2.Items.Add(New ListItem(rs.Fields("Version").Value, rs.Fields("Version").Value))
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objEAGet = Nothing

        'Populate Platform Drop Down List
        objEAGet = CreateObject("BeldaLia.biz")
        ' Tier3 gets the platforms for the selected Tier2 version; it has to run after Tier2 is
        ' filled, because it reads Tier2's selection.
        rs = (objEAGet.EAget("Categorizations", "Platform, CategorizationID, EAModule", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "'", 99999, "Version", Session("LoginType"), Session("LoginID"), Session.SessionID))
        If Not rs.EOF Then
            Do While Not (rs.EOF)

                If Tier3.Items.FindByValue(rs.Fields("Platform").Value) Is Nothing Then
                    Tier3.Items.Add(New ListItem(rs.Fields("Platform").Value, rs.Fields("Platform").Value))
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objEAGet = Nothing

        'Populate DB Drop Down List
        objEAGet = CreateObject("BeldaLia.biz")

        ' Tier4 gets the DB values for the selected Tier3 platform, completing the chain Tier1 to
        ' Tier2 to Tier3 to Tier4.
        rs = (objEAGet.EAget("Categorizations", "DB, CategorizationID, EAModule", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "'", 99999, "Version", Session("LoginType"), Session("LoginID"), Session.SessionID))

        If Not rs.EOF Then
            Do While Not rs.EOF
                If Tier4.Items.FindByValue(rs.Fields("DB").Value) Is Nothing Then
                    Tier4.Items.Add(New ListItem(rs.Fields("DB").Value, rs.Fields("DB").Value))
                End If

                rs.MoveNext()
            Loop
        End If
        rs.Close()
        objEAGet = Nothing

        ' The other tabs need a component id in session; without one, only the Component tab can
        ' be used.
        If IsNothing(Session("RecordLockComponentID")) Then
            ' Disable all Tabs except Component Tab
            Asset.Enabled = False
            Attributes.Enabled = False
            Attachments.Enabled = False
            Finances.Enabled = False
            Associations.Enabled = False
            Audit.Enabled = False

        Else
            Asset.Enabled = True
            Attributes.Enabled = True
            Attachments.Enabled = True
            Finances.Enabled = True
            Associations.Enabled = True
            Audit.Enabled = True

        End If

        If Not Page.IsPostBack Then

            ' Runs after the lists and record fields are filled, so on first load anything it sets
            ' replaces the values loaded above.
            RestoreDirtyData()

        End If

        'If Force Categorization is enabled, then bold categorizations
        Dim objForceCategorization
        ' Session value "Enabled" marks the four tier labels as required by showing them in bold;
        ' any other value leaves them unchanged.
        objForceCategorization = Session("ForceCategorization")
        If objForceCategorization = "Enabled" Then
            Tier1Label.Font.Bold = True
            Tier2Label.Font.Bold = True
            Tier3Label.Font.Bold = True
            Tier4Label.Font.Bold = True
        End If

        ' A predefined component is loaded like a normal record but then treated as a template.
        ' The database id and caption are cleared, the button reads Save, and both session flags
        ' are removed so the next request does not repeat this.
        If Session("PreDefinedComponent") = True Then

            SaveComponent.Text = Application(Session("Language") & " Save")

            DBID.Text = ""
            ComponentsLabel.Text = ""
            Session.Remove("PreDefinedComponent")
            Session.Remove("RecordLockComponentIDTryAndGetLock")

            'DisableTabs
            Asset.Enabled = False
            Attributes.Enabled = False
            Attachments.Enabled = False
            Finances.Enabled = False
            Associations.Enabled = False
            Audit.Enabled = False
        End If

        ' The condition is never true, so normal flow skips this block; the label is reached only
        ' through the On Error GoTo set when tracing is off.
        If 1 = 0 Then
ErrorHandler:
            ' HandleError receives the page name and method so the error can be reported where it
            ' happened.
            HandleError("Component_Edit.aspx | Page_Load")
        End If

    End Sub 'Page_Load
End Class
