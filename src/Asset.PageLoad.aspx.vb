' Runs the page setup for viewing and editing a single asset record. It first checks the session,
' login type, permissions and login state. Then it fills the form's drop-down lists from a
' business object created with CreateObject, which returns ADO recordsets. On a first request that
' carries an asset ID in session, it takes a record lock, loads the asset into the form and
' rebuilds the cascading company, business unit, site, organization, department and owner lists
' and the four tier lists. It also counts related records through a second business object that
' returns DataSets. State passes between requests in session keys such as
' RecordLockAssetIDTryAndGetLock, RecordLockAssetID, StartNewAsset and PreDefinedAsset.
' VBScriptStringText escapes text placed inside the client-side MsgBox scripts written to the
' ErrorMessage label.
Imports System.Data
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Partial Public Class Asset
Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs for every request. Lists that are empty are filled each time. The business unit, site,
    ''' organization and department lists are rebuilt only on the first request. The stored asset is
    ''' locked and loaded only on a first request whose session carries a nonzero asset ID. Almost
    ''' every step creates a fresh business object, makes one call, closes the returned recordset
    ''' and releases the object before the next step, so no recordset stays open across steps.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        ' Reused as a running index: inside each loop it holds the position of the item just
        ' added, so that item's Text and Value can be set through Items(index).
        Dim FoundRowCount As Integer
        ' Declared as Integer, so a session value is converted on assignment. A missing key gives
        ' 0, and a non-numeric value raises a conversion error that goes to GotError when tracing
        ' is off.
        Dim RecordLockID As Integer
        Dim RecordLockFD As Object
        Dim ReturnCode As Boolean
        Dim RecordLockUser As String
        Dim LockOwner As String
        Dim SQL As String
        Dim tempobj As Object
        Dim tempobj2 As ADODB.Recordset
        ' These hold the stored Tier2 to Tier4 values until the tier lists are filled near the end
        ' of the record load. Each value is then selected by matching it against the list values.
        Dim preselTier2 As String
        Dim preselTier3 As String
        Dim preselTier4 As String

        ' With tracing off, any runtime error jumps to GotError at the end of the method, which
        ' ends setup silently with whatever has been filled so far. With tracing on, the error
        ' propagates to ASP.NET as usual.
        If Session("Tracing") = "False" Then
            On Error GoTo GotError
        End If

        ' Response.Redirect with only a URL ends the response, so no later step runs for that
        ' request. Contact-type logins are sent to the console page stored in session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Initialize
        ErrorMessage.Text = ""

        ' A stored LCID of 0 counts as unset and leaves the session locale alone. Any other number
        ' is applied to the session.
        If Not IsNothing(Session("LCID")) Then
            If Not Session("LCID") = 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' Security
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn entry means the session has expired or was never set up, so the
            ' login page is told about the timeout through its query string.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The login ID is passed with single quotes doubled, the same escaping this file applies
        ' wherever the ID goes into SQL text. A False result sends the user to the console.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Response.Redirect("Console.aspx")
        End If

        ' This check runs after the permission check, and the first redirect that fires ends the
        ' request.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        ' Persistent Toolips that survive postback
        If IsPostBack = False Then
            LoadToolTips()
        End If

        ' Active Drop-Down Lists
        FoundRowCount = 1
        If Not IsNothing(Session("RecordLockAssetID")) Then
            RecordLockFD = Session("RecordLockAssetID")
        Else
            RecordLockFD = ""
        End If


        ' Populate the Drop-Down Lists
        If Status.Items.Count < 1 Then
            Status.Items.Add("")
            Status.Items.Add("")

            ' Populate Status List
            tempobj = CreateObject("EasyAccess.biz")
            ' The status list for the Asset module comes from getStatusList, with each status used
            ' as both text and value.
            rs = tempobj.getStatusList("Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    ' Rows are read until EOF. An empty recordset leaves only the two blanks, and
                    ' the recordset is closed in both cases.
                    Status.Items.Add(New ListItem(rs.Fields("Status").Value, rs.Fields("Status").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If
        ' StatusReason gets only its two placeholders here. Its real reasons depend on the asset's
        ' stored status and are loaded during the record load.
        If StatusReason.Items.Count < 1 AndAlso StatusReason.Items.Count < 1 Then
            StatusReason.Items.Add("")
            StatusReason.Items.Add("")
        End If
        If Impact.Items.Count < 1 Then
            Impact.Items.Add("")
            Impact.Items.Add("")
            ' Populate Impact List
            tempobj = CreateObject("EasyAccess.biz")
            ' EAGet takes table, columns, filter, a row number argument, ordering, then the login
            ' type, login ID and session ID. Every EAGet call in this file uses that order.
            rs = tempobj.EAGet("Impact", "Impact", "EAModule='Asset'", 9999, "ImpactID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    Impact.Items.Add(New ListItem(rs.Fields("Impact").Value, rs.Fields("Impact").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        If Priority.Items.Count < 1 Then
            Priority.Items.Add("")
            Priority.Items.Add("")
            ' Populate Priority List
            tempobj = CreateObject("EasyAccess.biz")
            ' Priority items show "ID - value" but keep only the ID as Value. For PriorityID 2 and
            ' PriorityValue High, the text is "2 - High" and the value is "2".
            rs = tempobj.getPriorityList("Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    Priority.Items.Add(New ListItem(rs.Fields("PriorityID").Value & " - " & rs.Fields("PriorityValue").Value, rs.Fields("PriorityID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add("")
            AssignedTo.Items.Add("")
            tempObj = CreateObject("EasyAccess.biz")
            ' The filter "1=1" matches every row, so all contacts are listed in ContactID order.
            ' Rows with a null ContactID are skipped.
            rs = tempObj.EAGet("Contact", "ContactID", "1=1", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("ContactID").Value) Then
                        AssignedTo.Items.Add(New ListItem(rs.Fields("ContactID").Value, rs.Fields("ContactID").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            tempObj = Nothing
        End If
        If AssetClass.Items.Count < 1 Then
            AssetClass.Items.Add("")
            AssetClass.Items.Add("")
            tempObj = CreateObject("EasyAccess.biz")
            ' Class items are added with text only, so each item's Value reads back as its text.
            ' The record loader relies on this when it finds the stored class with FindByValue.
            rs = tempObj.EAGet("Class", "Class", "EAModule='Asset'", 9999, "Class", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Class").Value) Then
                        AssetClass.Items.Add(New ListItem(rs.Fields("Class").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            tempObj = Nothing
        End If
        If AssetType.Items.Count < 1 Then
            AssetType.Items.Add("")
            AssetType.Items.Add("")
        End If
        If BackupAssetID.Items.Count < 1 Then
            BackupAssetID.Items.Add("")
            BackupAssetID.Items.Add("")
            tempObj = CreateObject("EasyAccess.biz")
            ' Every asset name is offered as a possible backup here. When a record is loaded, this
            ' list is rebuilt without the loaded asset.
            rs = tempObj.EAGet("Asset", "Asset", "AssetID > 0", 9999, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Asset").Value) And Not IsDBNull(rs.Fields("Asset").Value) Then
                        BackupAssetID.Items.Add(New ListItem(rs.Fields("Asset").Value, rs.Fields("Asset").Value))
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            tempObj = Nothing
        End If
        If MfgName.Items.Count < 1 Then
            MfgName.Items.Add("")
            MfgName.Items.Add("")
            ' Populate MfgName List
            tempobj = CreateObject("EasyAccess.biz")
            ' Manufacturer choices are company names, added as text-only items and ordered by
            ' CompanyName.
            rs = tempobj.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    MfgName.Items.Add(New ListItem(rs.Fields("CompanyName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If
        If SupplierName.Items.Count < 1 Then
            SupplierName.Items.Add("")
            SupplierName.Items.Add("")
            ' Populate SupplierName List
            tempobj = CreateObject("EasyAccess.biz")
            ' Supplier choices are the same company names as the manufacturer list, fetched by a
            ' separate query.
            rs = tempobj.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    SupplierName.Items.Add(New ListItem(rs.Fields("CompanyName").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        ' Company starts with one blank whose Value is the empty string, followed by names with
        ' their CompanyID as Value. A record load later replaces these items with name-valued
        ' ones.
        If Company.Items.Count < 1 Then
            Company.Items.Add(New ListItem("", ""))
            ' Populate Company List
            tempobj = CreateObject("EasyAccess.biz")
            rs = tempobj.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    FoundRowCount = FoundRowCount + 1
                    ' The company name is the visible text and the numeric CompanyID is the value
                    ' submitted with the form.
                    Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        ' Business units are rebuilt on every first request, not only when empty. Item 0 is a
        ' blank with Value 0, and only units tied to no company (CompanyID 0 or null) are listed,
        ' which matches the blank company a new asset starts with.
        If IsPostBack = False Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add("")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            FoundRowCount = 0
            ' Populate BusinessUnit List
            tempobj = CreateObject("EasyAccess.biz")
            rs = tempobj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", _
                9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        ' FoundRowCount is incremented before the add, so it equals the new item's
                        ' index. For example, the first non-null unit named HQ with ID 7 becomes
                        ' item 1 with text HQ and value 7. Null names are skipped without
                        ' incrementing, which keeps the index in step with the list.
                        FoundRowCount = FoundRowCount + 1
                        BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(FoundRowCount).Text = rs.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(FoundRowCount).Value = rs.Fields("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If


        ' If a postback brings back no items, one blank item with Value 0 is still added, so later
        ' code that reads the selection finds an item.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If

        If IsPostBack = False Then
            AssetSite.Items.Clear()
            AssetSite.Items.Add("")
            AssetSite.Items(0).Text = " "
            AssetSite.Items(0).Value = 0
            FoundRowCount = 0
            ' Populate Site List
            tempobj = CreateObject("EasyAccess.biz")
            ' Sites listed on first load are those tied to neither a business unit nor a company,
            ' the level below the unattached units above.
            rs = tempobj.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", _
                9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    If Not IsDBNull(rs.Fields("SiteName").Value) Then
                        ' This uses the same index bookkeeping as the business unit loop: the
                        ' counter is reset to 0 for the blank and points to each site just added.
                        FoundRowCount = FoundRowCount + 1
                        AssetSite.Items.Add(rs.Fields("SiteName").Value)
                        AssetSite.Items(FoundRowCount).Text = rs.Fields("SiteName").Value
                        AssetSite.Items(FoundRowCount).Value = rs.Fields("SiteID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        If AssetSite.Items.Count < 1 Then
            AssetSite.Items.Add(New ListItem(" ", 0))
        End If

        If IsPostBack = False Then
            Organization.Items.Clear()
            Organization.Items.Add("")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            FoundRowCount = 0
            ' Populate Organization List
            tempobj = CreateObject("EasyAccess.biz")
            ' Organizations listed on first load have no site, business unit or company.
            rs = tempobj.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", _
                9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        FoundRowCount = FoundRowCount + 1
                        Organization.Items.Add(rs.Fields("OrganizationName").Value)
                        Organization.Items(FoundRowCount).Text = rs.Fields("OrganizationName").Value
                        Organization.Items(FoundRowCount).Value = rs.Fields("OrganizationID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If IsPostBack = False Then
            Department.Items.Clear()
            Department.Items.Add("")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            FoundRowCount = 0
            ' Populate Department List
            tempobj = CreateObject("EasyAccess.biz")
            ' Departments listed on first load are attached to none of company, business unit,
            ' site or organization, completing the unattached hierarchy shown for a new asset.
            rs = tempobj.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", _
                9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                Do While rs.EOF = False
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        FoundRowCount = FoundRowCount + 1
                        Department.Items.Add(rs.Fields("DepartmentName").Value)
                        Department.Items(FoundRowCount).Text = rs.Fields("DepartmentName").Value
                        Department.Items(FoundRowCount).Value = rs.Fields("DepartmentID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If
        If AssignedTo.Items.Count < 1 Then
            AssignedTo.Items.Add(" ")
            tempObj = CreateObject("EasyAccess.biz")
            If Session("LoginType") = "Contact" Then
                rs = tempObj.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                rs = tempObj.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            rs.Sort = "ContactID Asc"
            If rs.EOF = False Then rs.MoveFirst()
            Do While rs.EOF = False
                AssignedTo.Items.Add(New ListItem(rs.Fields("ContactID").Value))
                rs.MoveNext()
            Loop
            rs.Close()
            tempObj = Nothing
        End If
        If Tier1.Items.Count < 1 Then
            'Populate Tier 1 List
            Tier1.Items.Add("")
            tempobj = CreateObject("EasyAccess.biz")
            ' Lists distinct products for the Asset module or for no module. Products are limited
            ' to those with no company, or with a company equal to the name of a group the login
            ' belongs to. The GROUP BY is appended to the filter text so each product appears
            ' once.
            rs = tempobj.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    If Not IsDBNull(rs.Fields("Product").Value) Then
                        Tier1.Items.Add(New ListItem(rs.Fields("Product").Value, rs.Fields("Product").Value))
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If
        ' We will always put blanks for Tier2-3-4 until the user does a postback
        If Tier2.Items.Count < 1 Then
            Tier2.Items.Add("")
        End If
        If Tier3.Items.Count < 1 Then
            Tier3.Items.Add("")
        End If
        If Tier4.Items.Count < 1 Then
            Tier4.Items.Add("")
        End If
        If Supported.Items.Count < 1 Then
            Supported.Items.Add("")
            Supported.Items.Add("")
            ' Populate Supported List
            tempobj = CreateObject("EasyAccess.biz")
            ' Supported values for the Asset module are added as text-only items, so when item 0
            ' is overwritten its value follows the stored text.
            rs = tempobj.EAget("Supported", "Supported", "EAModule='Asset'", 99999, "Supported", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    Supported.Items.Add(New ListItem(rs.Fields("Supported").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If
        If OwnershipType.Items.Count < 1 Then
            OwnershipType.Items.Add("")
            OwnershipType.Items.Add("")
            ' Populate OwnershipType List
            tempobj = CreateObject("EasyAccess.biz")
            ' Ownership types for the Asset module use the same two-blank layout, so the loader
            ' can write the stored ownership into item 0.
            rs = tempobj.EAget("OwnershipType", "OwnershipType", "EAModule='Asset'", 99999, "OwnershipType", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    OwnershipType.Items.Add(New ListItem(rs.Fields("OwnershipType").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            tempobj = Nothing
        End If

        ' clean up
        If Session("StartNewAsset") = "True" Then
            Session.Remove("StartNewAsset")
            Session.Add("StartNewAsset", "False")
            Clear_Info()
        End If

        ' Translate
        If Not Session("Language") = "English" And Not Page.IsPostBack Then Translate()

        ' Process the form
        If Not IsNothing(Session("RecordLockAssetIDTryAndGetLock")) Then
            ' The try-and-get-lock key is the first source of the asset ID to open.
            ' RecordLockAssetID is used only when this step leaves 0.
            RecordLockID = Session("RecordLockAssetIDTryAndGetLock")
        End If

        ' Both tests pass for any Integer, so the converted number, 0 included, is written back
        ' under the same key.
        If Not IsNothing(RecordLockID) AndAlso IsNumeric(RecordLockID) Then
            Session.Remove("RecordLockAssetIDTryAndGetLock")
            Session.Add("RecordLockAssetIDTryAndGetLock", RecordLockID)
        End If

        If IsNothing(RecordLockID) Then
            DeleteAsset.Enabled = False ' Disable the Delete Asset button
        End If

        ' A value of -1 means the license has expired. The message is written into the
        ' ErrorMessage label as a client-side VBScript MsgBox, and the rest of the setup is
        ' skipped.
        If RecordLockID = -1 Then
            ' Message texts are looked up in Application state under the session language, a space
            ' and the English phrase. With Language set to English, the key is "English Your
            ' current Server License has expired. ..." The MsgBox title comes from session.
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & Chr(34) & ", vbInformation, """ & Session("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If

        ' RecordLockID is an Integer, so a missing try-and-get-lock key leaves it 0, not Nothing.
        If RecordLockID = 0 Then
            ' Session keys are not case-sensitive, so this reads the same RecordLockAssetID entry
            ' that the lock steps below write.
            RecordLockID = Session("RecordlockAssetID")
        End If
        ' The record is loaded only on a first request with a nonzero ID. On postbacks, the values
        ' the user has in the form are left alone.
        If Not IsNothing(RecordLockID) And Not Page.IsPostBack And IsNumeric(RecordLockID) And Not RecordLockID = 0 Then
            RecordLockUser = Session("LoginID")
            ' Remove any Prior Record Locks
            If Not IsNothing(Session("RecordLockAssetID")) Then
                tempobj = CreateObject("EasyAccess.biz")
                ' Before the new asset is locked, any lock this login holds on the asset ID last
                ' stored in session is deleted, even when it is the same asset. Locks that belong
                ' to other owners are not matched by the filter.
                ReturnCode = tempobj.EADelete("RecordLock", "EAModuleID = " & Session("RecordLockAssetID") & " And EAModule = 'Asset' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                tempobj = Nothing
            End If
            ' Check for a record lock
            If RecordLockID > 0 Then
                tempobj = CreateObject("EasyAccess.biz")
                ' checkRecordLock returns the owner's login, or the text False when nobody holds
                ' the lock on this asset.
                LockOwner = tempobj.checkRecordLock(RecordLockID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
                tempobj = Nothing
                ' When another user holds the lock, the owner's name passes through
                ' VBScriptStringText so its quotes and markup characters cannot end the script
                ' string. The ID is still stored and LockAsset is called, and the record is still
                ' loaded below so it can be viewed.
                If Not LockOwner = "False" And Not LockOwner = Session("LoginID") Then
                    ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session("Language") & " The Asset is currently locked. You will not be able to make changes to this Asset.") & " " & Application.Item(Session("Language") & " The Lock Owner is") & " " & VBScriptStringText(LockOwner) & "." & Chr(34) & ", vbInformation, """ & Session("MsgBoxTitle") & Chr(34) & "</script>"
                    Session.Remove("RecordLockAssetID")
                    Session.Add("RecordLockAssetID", RecordLockID)
                    LockAsset()
                Else
                    ' Bogus Record Lock, so delete it.
                    If LockOwner = Session("LoginID") Then
                        tempobj = CreateObject("EasyAccess.biz")
                        ReturnCode = tempobj.deleteRecordLock(RecordLockID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        tempobj = Nothing
                    End If
                    ' Insert the Record Lock
                    tempobj = CreateObject("EasyAccess.biz")
                    ' getRecordLock returns False when the lock cannot be taken. The page then
                    ' shows the locked message without an owner name and calls LockAsset.
                    ReturnCode = tempobj.getRecordLock(RecordLockID, RecordLockUser, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    tempobj = Nothing
                    If ReturnCode = False Then
                        Session.Remove("RecordLockAssetID")
                        Session.Add("RecordLockAssetID", RecordLockID)

                        LockAsset()
                        ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session("Language") & " The Asset is currently locked. You will not be able to make changes to this Asset.") & Chr(34) & ", vbInformation, """ & Session("MsgBoxTitle") & Chr(34) & "</script>"
                    Else
                        ' When the lock is taken, only the ID is stored. Either way, later steps
                        ' and requests read the same asset ID from RecordLockAssetID.
                        Session.Remove("RecordLockAssetID")
                        Session.Add("RecordLockAssetID", RecordLockID)
                    End If
                End If
            End If
            ' Lock in Data
            FoundRowCount = 1
            tempobj = CreateObject("EasyAccess.biz")
            ' The ID is numeric, so it is written without quotes: ID 42 gives the filter "AssetID
            ' = 42". If no row matches, the form fields stay as they are and only the tier lists,
            ' buttons and counters below are updated.
            rs = tempobj.getAsset("AssetID = " & RecordLockID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                If Not IsDBNull(rs.Fields("Asset").Value) Then
                    ' AssetID shows the asset's name field, while DBID holds the numeric key. The
                    ' counters below use one or the other.
                    AssetID.Text = rs.Fields("Asset").Value
                    AssetTrackingLabel.Text = Application.Item(Session("Language") & " Asset") & " " & rs.Fields("Asset").Value
                    Session.Remove("CurrentAsset")
                    Session.Add("CurrentAsset", rs.Fields("Asset").Value)
                    Session.Remove("RecordlockAssetID")
                    ' The stored ID is set again once the row has a name, so the license counter
                    ' and the next request find it.
                    Session.Add("RecordLockAssetID", RecordLockID)
                End If
                If Not IsDBNull(rs.Fields("AssetID").Value) Then DBID.Text = rs.Fields("AssetID").Value
                If Not IsDBNull(rs.Fields("CreateDate").Value) Then SubmitDate.Text = rs.Fields("CreateDate").Value
                If Not IsDBNull(rs.Fields("Submitter").Value) Then Submitter.Text = rs.Fields("Submitter").Value
                If Not IsDBNull(rs.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = rs.Fields("LastModifiedDate").Value
                If Not IsDBNull(rs.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = rs.Fields("LastModifiedBy").Value
                If Not IsDBNull(rs.Fields("AssetName").Value) Then AssetName.Text = rs.Fields("AssetName").Value
                ' Clearing first makes the Count test true, so the backup list is always rebuilt
                ' here, this time without the loaded asset so it cannot be picked as its own
                ' backup. For DBID 42, the filter is "AssetID > 0 and AssetID <> '42'".
                BackupAssetID.Items.Clear()
                If BackupAssetID.Items.Count < 1 Then
                    BackupAssetID.Items.Add("")
                    BackupAssetID.Items.Add("")
                    tempObj = CreateObject("EasyAccess.biz")
                    rs2 = tempObj.EAGet("Asset", "Asset", "AssetID > 0 and AssetID <> '" & DBID.Text & "'", 9999, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rs2.EOF = False Then
                        rs2.MoveFirst()
                        While Not rs2.EOF
                            If Not IsDBNull(rs2.Fields("Asset").Value) And Not IsDBNull(rs2.Fields("Asset").Value) Then
                                BackupAssetID.Items.Add(New ListItem(rs2.Fields("Asset").Value, rs2.Fields("Asset").Value))
                            End If
                            rs2.MoveNext()
                        End While
                    End If
                    rs2.Close()
                    tempObj = Nothing
                End If
                If Not IsDBNull(rs.Fields("BackupAssetID").Value) Then
                    If BackupAssetID.Items.Count = 0 Then
                        BackupAssetID.Items.Add("")
                        BackupAssetID.Items.Add("")
                    End If
                    ' The stored backup is written into item 0 and selected rather than looked up
                    ' among the rows, so it shows even if that asset is no longer listed.
                    BackupAssetID.SelectedIndex = 0
                    BackupAssetID.Items(0).Text = rs.Fields("BackupAssetID").Value
                End If
                If Not IsDBNull(rs.Fields("Comments").Value) Then Comment.Text = rs.Fields("Comments").Value
                If Not IsDBNull(rs.Fields("Location").Value) Then Location.Text = rs.Fields("Location").Value
                ' Pattern for the drop-downs below: if the list is somehow empty, two blanks are
                ' added, then item 0 is selected and its text replaced with the stored value. For
                ' a stored status Open, the list reads "Open", "", then the status rows, so Open
                ' is selected even if it is no longer an offered status.
                If Not IsDBNull(rs.Fields("Status").Value) Then
                    If Status.Items.Count = 0 Then
                        Status.Items.Add("")
                        Status.Items.Add("")
                    End If
                    Status.SelectedIndex = 0
                    Status.SelectedItem.Text = rs.Fields("Status").Value
                End If
                If Not IsDBNull(rs.Fields("StatusReason").Value) Then
                    ' Item 0 exists because two placeholders were added earlier. The reasons are
                    ' reloaded only when a status is selected and its text is not blank.
                    StatusReason.Items(0).Text = rs.Fields("StatusReason").Value
                    'Process StatusReason
                    If Not IsNothing(StatusReason.SelectedItem) Then
                        If Not Trim(Status.SelectedItem.Text) = "" Then
                            tempobj = CreateObject("EasyAccess.biz")
                            ' Status.SelectedItem.Value gives the stored status because item 0 was
                            ' created with text only, and a ListItem without a value of its own
                            ' returns its text.
                            rs2 = tempobj.EAGet("StatusReason", "Reason", "EAModule = 'Asset' AND Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            ' FoundRowCount starts at 1 here because the stored reason occupies
                            ' index 0. It is incremented after the add, so it points to the item
                            ' just added.
                            FoundRowCount = 1
                            ' The list is rebuilt with the stored reason at index 0, so it stays
                            ' the selection, followed by every non-null reason defined for that
                            ' status.
                            StatusReason.Items.Clear()
                            StatusReason.Items.Add(rs.Fields("StatusReason").Value)
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                Do While Not rs2.EOF
                                    If Not IsDBNull(rs2.Fields("Reason").Value) Then
                                        StatusReason.Items.Add(rs2.Fields("Reason").Value)
                                        StatusReason.Items(FoundRowCount).Text = rs2.Fields("Reason").Value
                                        FoundRowCount = FoundRowCount + 1
                                    End If
                                    rs2.MoveNext()
                                Loop
                            End If
                            rs2.Close()
                            tempobj = Nothing
                        End If
                    End If
                End If



                If Not IsDBNull(rs.Fields("Class").Value) Then
                    ' For an unknown class, FindByValue returns Nothing and IndexOf gives -1, so
                    ' the selection falls back to item 0. That item is blank, so the type list is
                    ' not reloaded.
                    AssetClass.SelectedIndex = AssetClass.Items.IndexOf(AssetClass.Items.FindByValue(rs.Fields("Class").Value))
                    If Not IsNothing(AssetClass.SelectedItem) Then
                        If Not Trim(AssetClass.SelectedItem.Text) = "" Then
                            tempobj = CreateObject("EasyAccess.biz")
                            ' Types are rebuilt for the selected class with a single-space item at
                            ' index 0, which the stored type overwrites a few steps later.
                            rs2 = tempobj.EAGet("Type", "Type", "EAModule = 'Asset' AND Class = '" & Replace(AssetClass.SelectedItem.Value, "'", "''") & "'", 9999, "Type Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            FoundRowCount = 1
                            AssetType.Items.Clear()
                            AssetType.Items.Add(" ")
                            If Not rs2.EOF Then
                                rs2.MoveFirst()
                                Do While Not rs2.EOF
                                    If Not IsDBNull(rs2.Fields("Type").Value) Then
                                        AssetType.Items.Add(rs2.Fields("Type").Value)
                                        ' The counter starts at 1 for the space item and is
                                        ' incremented after each add, so it always points at the
                                        ' next free index.
                                        AssetType.Items(FoundRowCount).Text = rs2.Fields("Type").Value
                                        FoundRowCount = FoundRowCount + 1
                                    End If
                                    rs2.MoveNext()
                                Loop
                            End If
                            rs2.Close()
                            tempobj = Nothing
                        End If
                    End If
                End If

                If Not IsDBNull(rs.Fields("Type").Value) Then
                    If AssetType.Items.Count = 0 Then
                        AssetType.Items.Add("")
                        AssetType.Items.Add("")
                    End If
                    AssetType.SelectedIndex = 0
                    ' The stored type replaces item 0 whether or not the type list was reloaded,
                    ' so the asset's own type stays selected.
                    AssetType.SelectedItem.Text = rs.Fields("Type").Value
                End If
                If Not IsDBNull(rs.Fields("Priority").Value) Then
                    If Priority.Items.Count = 0 Then
                        Priority.Items.Add("")
                        Priority.Items.Add("")
                    End If
                    Priority.SelectedIndex = 0
                    ' Only the raw stored priority is shown here, not the "ID - value" text used
                    ' for the queried rows.
                    Priority.SelectedItem.Text = rs.Fields("Priority").Value
                End If
                If Not IsDBNull(rs.Fields("Impact").Value) Then
                    If Impact.Items.Count = 0 Then
                        Impact.Items.Add("")
                        Impact.Items.Add("")
                    End If
                    Impact.SelectedIndex = 0
                    Impact.SelectedItem.Text = rs.Fields("Impact").Value
                End If
                If Not IsDBNull(rs.Fields("TagNumber").Value) Then TagNumber.Text = rs.Fields("TagNumber").Value
                If Not IsDBNull(rs.Fields("SerialNumber").Value) Then SerialNumber.Text = rs.Fields("SerialNumber").Value
                If Not IsDBNull(rs.Fields("PartNumber").Value) Then PartNumber.Text = rs.Fields("PartNumber").Value
                If Not IsDBNull(rs.Fields("Model").Value) Then ModelNumber.Text = rs.Fields("Model").Value
                If Not IsDBNull(rs.Fields("Version").Value) Then Version.Text = rs.Fields("Version").Value
                If Not IsDBNull(rs.Fields("Supported").Value) Then
                    If Supported.Items.Count = 0 Then
                        Supported.Items.Add("")
                        Supported.Items.Add("")
                    End If
                    Supported.SelectedIndex = 0
                    Supported.SelectedItem.Text = rs.Fields("Supported").Value
                End If
                If Not IsDBNull(rs.Fields("ManufacturerName").Value) Then
                    If MfgName.Items.Count = 0 Then
                        MfgName.Items.Add("")
                        MfgName.Items.Add("")
                    End If
                    MfgName.SelectedIndex = 0
                    MfgName.SelectedItem.Text = rs.Fields("ManufacturerName").Value
                End If
                If Not IsDBNull(rs.Fields("Owner").Value) Then
                    If AssignedTo.Items.Count = 0 Then
                        AssignedTo.Items.Add("")
                        AssignedTo.Items.Add("")
                    End If
                    AssignedTo.SelectedIndex = 0
                    ' The stored owner is written into AssignedTo item 0. If the organization and
                    ' department branches below rebuild the list, the stored owner is put back as
                    ' its first item.
                    AssignedTo.SelectedItem.Text = rs.Fields("Owner").Value
                End If
                If Not IsDBNull(rs.Fields("Ownership").Value) Then
                    If OwnershipType.Items.Count = 0 Then
                        OwnershipType.Items.Add("")
                        OwnershipType.Items.Add("")
                    End If
                    OwnershipType.SelectedIndex = 0
                    OwnershipType.SelectedItem.Text = rs.Fields("Ownership").Value
                End If
                If Not IsDBNull(rs.Fields("Supplier").Value) Then
                    If SupplierName.Items.Count = 0 Then
                        SupplierName.Items.Add("")
                        SupplierName.Items.Add("")
                    End If
                    SupplierName.SelectedIndex = 0
                    SupplierName.SelectedItem.Text = rs.Fields("Supplier").Value
                End If
                If Not IsDBNull(rs.Fields("ReceivedDate").Value) Then ReceivedDate.Text = rs.Fields("ReceivedDate").Value
                If Not IsDBNull(rs.Fields("Availability").Value) Then AvailabilityDate.Text = rs.Fields("Availability").Value
                If Not IsDBNull(rs.Fields("DeployDate").Value) Then DeployedDate.Text = rs.Fields("DeployDate").Value
                If Not IsDBNull(rs.Fields("ReturnDate").Value) Then ReturnDate.Text = rs.Fields("ReturnDate").Value
                If Not IsDBNull(rs.Fields("AuditDate").Value) Then AuditDate.Text = rs.Fields("AuditDate").Value
                ' ADO matches field names without regard to case, so "Disposaldate" reads the same
                ' field the test checks.
                If Not IsDBNull(rs.Fields("DisposalDate").Value) Then DisposalDate.Text = rs.Fields("Disposaldate").Value
                If Not IsDBNull(rs.Fields("Tier1").Value) Then
                    If Tier1.Items.Count = 0 Then
                        Tier1.Items.Add("")
                        Tier1.Items.Add("")
                    End If
                    Tier1.SelectedIndex = 0
                    ' Tier1's stored product in item 0 drives the Tier2 query after the record is
                    ' closed.
                    Tier1.SelectedItem.Text = rs.Fields("Tier1").Value
                End If
                If Not IsDBNull(rs.Fields("Tier2").Value) Then preselTier2 = rs.Fields("Tier2").Value
                If Not IsDBNull(rs.Fields("Tier3").Value) Then preselTier3 = rs.Fields("Tier3").Value
                If Not IsDBNull(rs.Fields("Tier4").Value) Then preselTier4 = rs.Fields("Tier4").Value
                ' When an existing asset is shown, the save button reads "Modify" in the session
                ' language.
                SaveAsset.Text = Application.Item(Session("Language") & " Modify")

                tempobj2 = New ADODB.Recordset
                SQL = ""

                'Company DropDown Load
                Company.Items.Clear()
                ' The stored company name goes first so it is the default selection, then a blank,
                ' then every company name. Here names serve as values instead of CompanyID.
                If Not IsDBNull(rs.Fields("Company").Value) Then Company.Items.Add(New ListItem(rs.Fields("Company").Value, rs.Fields("Company").Value))
                Company.Items.Add(New ListItem("", ""))
                tempobj = CreateObject("EasyAccess.biz")
                tempobj2 = tempobj.EAget("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If tempobj2.EOF = False Then
                    Do While tempobj2.EOF = False
                        Company.Items.Add(New ListItem(tempobj2.Fields("CompanyName").Value, tempobj2.Fields("CompanyName").Value))
                        tempobj2.MoveNext()
                    Loop
                End If
                tempobj2.Close()
                tempobj = Nothing

                'BusinessUnit DropDown Load
                BusinessUnit.Items.Clear()
                ' Business units are rebuilt in the same shape: the stored unit first, then the
                ' units for the selected company, then a blank at the end to clear the choice.
                If Not IsDBNull(rs.Fields("BusinessUnit").Value) Then BusinessUnit.Items.Add(New ListItem(rs.Fields("BusinessUnit").Value, rs.Fields("BusinessUnit").Value))

                ' Process Company to reload Business Unit DropDown
                If Not IsNothing(Company.SelectedItem) Then
                    ' SQL starts as a company condition, and each lower level appends its own, so
                    ' every list is narrowed by all selections above it. With company Main, unit
                    ' East and site North, the organization filter reads "CompanyName = 'Main' And
                    ' BusinessUnitName = 'East' And SiteName = 'North'".
                    If Not Trim(Company.SelectedItem.Text) = "" Then
                        SQL = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
                    Else
                        ' A blank company selects units attached to no company, matching the list
                        ' shown on a first load without a record.
                        SQL = "(CompanyID = 0 or CompanyID Is Null) "
                    End If
                End If
                tempobj = CreateObject("EasyAccess.biz")
                tempobj2 = tempobj.EAGet("BusinessUnit", "BusinessUnitName", SQL, 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If tempobj2.EOF = False Then
                    Do While tempobj2.EOF = False
                        If Not IsDBNull(tempobj2.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(tempobj2.Fields("BusinessUnitName").Value, tempobj2.Fields("BusinessUnitName").Value))
                        End If
                        tempobj2.MoveNext()
                    Loop
                End If
                tempobj2.Close()
                tempobj = Nothing
                BusinessUnit.Items.Add(New ListItem("", ""))

                'Site DropDown Load
                AssetSite.Items.Clear()
                If Not IsDBNull(rs.Fields("Site").Value) Then AssetSite.Items.Add(New ListItem(rs.Fields("Site").Value, rs.Fields("Site").Value))

                ' Process Business Unit to reload Site DropDown
                If Not IsNothing(BusinessUnit.SelectedItem) Then
                    If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                        ' Len(SQL) = 0 means no condition has been added yet, so this condition
                        ' starts the filter. Otherwise it is joined with And.
                        If Len(SQL) = 0 Then
                            SQL = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        Else
                            SQL = SQL & " And BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                End If
                tempobj = CreateObject("EasyAccess.biz")
                tempobj2 = tempobj.EAGet("Site", "SiteName", SQL, 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If tempobj2.EOF = False Then
                    Do While tempobj2.EOF = False
                        If Not IsDBNull(tempobj2.Fields("SiteName").Value) And Not IsDBNull(tempobj2.Fields("SiteName").Value) Then
                            AssetSite.Items.Add(New ListItem(tempobj2.Fields("SiteName").Value, tempobj2.Fields("SiteName").Value))
                        End If
                        tempobj2.MoveNext()
                    Loop
                End If
                tempobj2.Close()
                tempobj = Nothing
                ' The trailing blank gives the user a way to clear the site.
                AssetSite.Items.Add(New ListItem("", ""))

                'Organization DropDown Load
                Organization.Items.Clear()
                If Not IsDBNull(rs.Fields("Organization").Value) Then Organization.Items.Add(New ListItem(rs.Fields("Organization").Value, rs.Fields("Organization").Value))

                ' Process Site to reload Organization DropDown
                If Not IsNothing(AssetSite.SelectedItem) Then
                    If Not Trim(AssetSite.SelectedItem.Text) = "" Then
                        If Len(SQL) = 0 Then
                            SQL = " SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
                        Else
                            SQL = SQL & " And SiteName = '" & Replace(AssetSite.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                    tempobj = CreateObject("EasyAccess.biz")
                    tempobj2 = tempobj.EAGet("Organization", "OrganizationName", SQL, 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If tempobj2.EOF = False Then
                        Do While tempobj2.EOF = False
                            If Not IsDBNull(tempobj2.Fields("OrganizationName").Value) Then
                                Organization.Items.Add(New ListItem(tempobj2.Fields("OrganizationName").Value, tempobj2.Fields("OrganizationName").Value))
                            End If
                            tempobj2.MoveNext()
                        Loop
                    End If
                    tempobj2.Close()
                    tempobj = Nothing
                    ' The trailing blank lets the organization be cleared, as with the levels
                    ' above.
                    Organization.Items.Add(New ListItem("", ""))
                End If


                'Department DropDown Load
                Department.Items.Clear()
                If Not IsDBNull(rs.Fields("Department").Value) Then Department.Items.Add(New ListItem(rs.Fields("Department").Value, rs.Fields("Department").Value))

                ' Process Organization to reload Department DropDown
                If Not IsNothing(Organization.SelectedItem) Then
                    If Not Trim(Organization.SelectedItem.Text) = "" Then
                        If Len(SQL) = 0 Then
                            SQL = " OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        Else
                            SQL = SQL & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                        End If
                    End If
                    tempobj = CreateObject("EasyAccess.biz")
                    tempobj2 = tempobj.EAGet("Department", "DepartmentName", SQL, 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If tempobj2.EOF = False Then
                        Do While tempobj2.EOF = False
                            If Not IsDBNull(tempobj2.Fields("DepartmentName").Value) Then
                                Department.Items.Add(New ListItem(tempobj2.Fields("DepartmentName").Value, tempobj2.Fields("DepartmentName").Value))
                            End If
                            tempobj2.MoveNext()
                        Loop
                    End If
                    tempobj2.Close()
                    tempobj = Nothing
                    Department.Items.Add(New ListItem("", ""))

                    'Owner DropDown Load
                    AssignedTo.Items.Clear()
                    If Not IsDBNull(rs.Fields("Owner").Value) Then AssignedTo.Items.Add(New ListItem(rs.Fields("Owner").Value, rs.Fields("Owner").Value))

                    ' Process Department to reload Owner DropDown
                    If Not IsNothing(Department.SelectedItem) Then
                        If Not Trim(Department.SelectedItem.Text) = "" Then
                            If Len(SQL) = 0 Then
                                SQL = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                            Else
                                SQL = SQL & " And DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                            End If
                        End If
                        tempobj = CreateObject("EasyAccess.biz")
                        ' Contacts are filtered by the whole accumulated filter, so only contacts
                        ' matching every selected level are offered after the stored owner.
                        tempobj2 = tempobj.EAGet("Contact", "ContactID", SQL, 99999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        If tempobj2.EOF = False Then
                            Do While tempobj2.EOF = False
                                If Not IsDBNull(tempobj2.Fields("ContactID").Value) Then AssignedTo.Items.Add(New ListItem(tempobj2.Fields("ContactID").Value, tempobj2.Fields("ContactID").Value))
                                tempobj2.MoveNext()
                            Loop
                        End If
                        tempobj2.Close()
                        tempobj = Nothing
                        AssignedTo.Items.Add(New ListItem("", ""))
                    End If 'Process Department SelectedItem
                End If 'Process Organization SelectedItem
            Else
                ' Could not find any Assets with this internal ID
            End If
            ' The asset recordset is closed whether or not a row was found.
            rs.Close()
            tempobj = Nothing

            ' Populate the Drop-Down Lists
            tempobj = CreateObject("EasyAccess.biz")
            ' The tiers load in order because each query uses the selection of the tier before it:
            ' Tier2 versions for the Tier1 product, Tier3 platforms for that version and Tier4
            ' databases for that platform. Rows are appended after the blank item at index 0.
            rs = tempobj.EASelect("Select Distinct Version FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Product = '" & Replace(Trim(Tier1.SelectedItem.Text), "'", "''") & "' ORDER BY Version", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    Tier2.Items.Add(New ListItem(rs.Fields("Version").Value, rs.Fields("Version").Value))
                    rs.MoveNext()
                Loop
                ' A stored value that is missing from the list gives index -1, which leaves the
                ' blank first item selected. The next tier is then queried with an empty value.
                Tier2.SelectedIndex = Tier2.Items.IndexOf(Tier2.Items.FindByValue(preselTier2))
            End If
            rs.Close()
            tempobj = Nothing

            tempobj = CreateObject("EasyAccess.biz")
            rs = tempobj.EASelect("Select DISTINCT Platform FROM Categorizations WHERE (EAModule = 'Asset' or EAModule is Null or EAModule = '') AND Version = '" & Replace(Trim(Tier2.SelectedItem.Text), "'", "''") & "' ORDER BY Platform", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    Tier3.Items.Add(New ListItem(rs.Fields("Platform").Value, rs.Fields("Platform").Value))
                    rs.MoveNext()
                Loop
                ' Tier3 is selected by value before Tier4 is queried, for the same reason as
                ' Tier2.
                Tier3.SelectedIndex = Tier3.Items.IndexOf(Tier3.Items.FindByValue(preselTier3))
            End If
            rs.Close()
            tempobj = Nothing

            tempobj = CreateObject("EasyAccess.biz")
            rs = tempobj.EASelect("Select DISTINCT DB FROM Categorizations WHERE (EAModule = 'Asset' or EAModule = '' or EAModule is Null) AND Platform = '" & Replace(Trim(Tier3.SelectedItem.Text), "'", "''") & "' ORDER BY DB", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                Do While rs.EOF = False
                    Tier4.Items.Add(New ListItem(rs.Fields("DB").Value, rs.Fields("DB").Value))
                    rs.MoveNext()
                Loop
                Tier4.SelectedIndex = Tier4.Items.IndexOf(Tier4.Items.FindByValue(preselTier4))
            End If
            rs.Close()
            tempobj = Nothing


            ' Set Buttons to Default State
            ' Delete button is enabled for people with "Full" permissions
            DeleteAsset.Visible = True ' (display) 
            ' After a load, Delete is shown and enabled. SetLoginView runs later in this method
            ' and sets hide and unhide by access level.
            DeleteAsset.Enabled = True ' (active)

            ' Components
            Dim ds As New DataSet
            ' These counters use a second business object whose EAGet returns a DataSet, and only
            ' the row count of its first table is read. A counter with rows turns dark blue and
            ' bold and shows the count with a singular or plural translated word, so 3 rows give
            ' "3 " followed by the translation of " Components". With no rows, the link is left
            ' unchanged.
            tempobj = CreateObject("BizClass.NET")
            ' Components are matched on the asset's name in AssetID, quoted, while the other
            ' counters use the numeric DBID or the stored session ID unquoted.
            ds = tempobj.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(AssetID.Text, "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Components.ForeColor = System.Drawing.Color.DarkBlue
                Components.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Components.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Component")
                Else
                    Components.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Components")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            ' Licenses
            tempobj = CreateObject("BizClass.NET")
            ' Licenses are matched on the asset ID stored in session, which the lock steps above
            ' set to the ID being loaded.
            ds = tempobj.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = System.Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Licenses.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License")
                Else
                    Licenses.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            ' Attributes
            tempobj = CreateObject("BizClass.NET")
            ' Attributes, finances, schedules and attachments all follow one shape: rows tagged
            ' with module Asset and this asset's DBID.
            ds = tempobj.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = System.Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            ' Financials
            tempobj = CreateObject("BizClass.NET")
            ds = tempobj.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Financing.ForeColor = System.Drawing.Color.DarkBlue
                Financing.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Financing.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
                Else
                    Financing.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            ' Schedules
            tempobj = CreateObject("BizClass.NET")
            ds = tempobj.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = System.Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule")
                Else
                    Schedule.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            ' Associations
            tempobj = CreateObject("BizClass.NET")
            ' Associations are counted in both directions, whether the asset is the source of the
            ' link or the associated item.
            ds = tempobj.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & DBID.Text & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            ' Attachments
            tempobj = CreateObject("BizClass.NET")
            ds = tempobj.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & DBID.Text, 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                AssetAttachments.ForeColor = System.Drawing.Color.DarkBlue
                AssetAttachments.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    AssetAttachments.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    AssetAttachments.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing

            'Audits
            tempobj = CreateObject("BizClass.NET")
            ' Audit rows hold the asset key in a column named ID instead of EAModuleID.
            ds = tempobj.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & DBID.Text, 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = System.Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If ds.Tables(0).Rows.Count = 1 Then
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
                Else
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
                End If
            End If
            ds.Dispose()
            tempobj = Nothing
        End If


        ' Restore Data
        If Not IsPostBack Then
            ' RestoreDirtyData runs after the record load, so anything it writes to the form lands
            ' on top of the loaded values.
            RestoreDirtyData()
        End If

        ' Option to Force Categorization
        tempobj = Session("ForceCategorization")
        If tempobj = "Enabled" Then
            Tier1Label.Font.Bold = True
            Tier2Label.Font.Bold = True
            Tier3Label.Font.Bold = True
            Tier4Label.Font.Bold = True
        End If

        ' Set Hide/UnHide according to AccessLevel/AccessList
        SetLoginView()

        ' Option for Pre-Defined Assets from the Catalog screen
        If Session("PreDefinedAsset") = True Then
            SaveAsset.Text = Application.Item(Session("Language") & " Save")
            DBID.Text = ""
            AssetTrackingLabel.Text = ""
            Session.Remove("PreDefinedAsset")
            Session.Remove("RecordLockAssetIDTryAndGetLock")
            Session.Remove("RecordLockAssetID")

            Components.Enabled = False

            Attributes.Enabled = False

            Financing.Enabled = False

            Schedule.Enabled = False
            Associations.Enabled = False

            Audit.Enabled = False

            AssetAttachments.Enabled = False

            Licenses.Enabled = False

        End If
' This is the target of On Error GoTo. Nothing follows it, so an error ends the method without a
' message and leaves the page as filled so far.
GotError:

    End Sub

    ''' <summary>
    ''' Prepares text to sit inside a double-quoted VBScript string in the emitted script. Quotes
    ''' are doubled. Each &lt;, &gt;, &amp;, CR and LF is replaced by closing the string,
    ''' concatenating Chr of the character code and reopening it, so for a"b&lt; the result is a""b"
    ''' &amp; Chr(60) &amp; " and none of those characters appears literally in the script text.
    ''' Nothing returns an empty string, and other characters pass through unchanged.
    ''' </summary>
    Private Function VBScriptStringText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In value
            Select Case c
                Case """"c
                    sb.Append("""""")
                Case "<"c, ">"c, "&"c, ControlChars.Cr, ControlChars.Lf
                    sb.Append(""" & Chr(" & AscW(c) & ") & """)
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function
End Class
