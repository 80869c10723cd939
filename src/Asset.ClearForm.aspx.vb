' Resets the asset page to a blank, unselected form. It first releases any record lock the session
' holds on an asset, then blanks the text fields and selects each dropdown's first entry. Next it
' rebuilds the product, company, business unit, site, organization, department and assignee lists
' through late-bound "EasyAccess.biz" objects, passing the session's LoginType, LoginID and
' SessionID with every call. Finally it disables the per-asset tab buttons and sets their captions
' from the Application("Item") text table for the session's language.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports ADODB


Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub Clear_Info()
        ' Errors jump to the label at the end only when Session("Tracing") is "False"; any other
        ' value lets errors propagate. After such a jump, every later reset step is skipped, so
        ' the form can be left partly cleared.
        If Session("Tracing") = "False" Then On Error GoTo Clear_InfoError
        Dim temp As Object
        ' The session key holds the ID of the asset whose lock this session owns. The business
        ' object is asked to delete the "Asset" lock for that ID, identified by the caller's login
        ' type, login ID and session ID.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            temp = Session("RecordLockAssetID")
            Dim b
            b = CreateObject("EasyAccess.biz")
            Dim errString As String
            errString = b.deleteRecordLock(temp, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
            b = Nothing
        End If

        DBID.Text = ""
        AssetID.Text = ""
        AssetName.Text = ""
        ' These lists are not emptied. Only the first entry is blanked and selected, so the loaded
        ' choices stay available for the next record.
        BackupAssetID.Items(0).Text = ""
        BackupAssetID.Items(0).Value = ""
        BackupAssetID.SelectedIndex = 0
        Comment.Text = ""
        Location.Text = ""
        Status.Items(0).Text = ""
        Status.SelectedIndex = 0
        Priority.Items(0).Text = ""
        Priority.Items(0).Value = ""
        Priority.SelectedIndex = 0
        Impact.Items(0).Text = ""
        Impact.Items(0).Value = ""
        Impact.SelectedIndex = 0
        Supported.Items(0).Text = ""
        Supported.SelectedIndex = 0
        TagNumber.Text = ""
        ModelNumber.Text = ""
        PartNumber.Text = ""
        StatusReason.Items(0).Text = ""
        StatusReason.SelectedIndex = 0
        AssetClass.Items(0).Text = ""
        AssetClass.SelectedIndex = 0
        AssetType.Items(0).Text = ""
        AssetType.SelectedIndex = 0
        OwnershipType.Items(0).Text = ""
        OwnershipType.SelectedIndex = 0
        SerialNumber.Text = ""
        Version.Text = ""
        MfgName.Items(0).Text = ""
        MfgName.SelectedIndex = 0
        SupplierName.Items(0).Text = ""
        SupplierName.SelectedIndex = 0
        ReceivedDate.Text = ""
        AvailabilityDate.Text = ""
        DeployedDate.Text = ""
        AuditDate.Text = ""
        ReturnDate.Text = ""
        DisposalDate.Text = ""
        LastModifiedDate.Text = ""
        Tier1.Items(0).Text = ""
        Tier1.SelectedIndex = 0
        ' Tier2, Tier3 and Tier4 are emptied down to a single blank entry. Tier1 is blanked here
        ' but refilled from the database further down.
        Tier2.Items.Clear()
        Tier2.Items.Add(" ")
        Tier2.Items(0).Text = ""
        Tier2.SelectedIndex = 0
        Tier3.Items.Clear()
        Tier3.Items.Add(" ")
        Tier3.Items(0).Text = ""
        Tier3.SelectedIndex = 0
        Tier4.Items.Clear()
        Tier4.Items.Add(" ")
        Tier4.Items(0).Text = ""
        Tier4.Items(0).Value = ""
        Tier4.SelectedIndex = 0
        Submitter.Text = ""
        SubmitDate.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedBy.Text = ""
        DBID.Text = ""

        ' The delete button gets back its normal caption and is enabled again. The Yes and No
        ' confirmation buttons are disabled, so no pending delete confirmation carries over.
        DeleteAsset.Text = Application("Item")(Session("Language") & " Delete")
        DeleteAsset.Enabled = True
        No.Enabled = False
        Yes.Enabled = False

        Components.Enabled = False
        Attributes.Enabled = False
        Financing.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Licenses.Enabled = False
        SaveAsset.Text = Application("Item")(Session("Language") & " Save")

        AssetTrackingLabel.Text = Application("Item")(Session("Language") & " Asset Information")
        ' Removing both lock keys means later code finds no asset locked or awaiting a lock for
        ' this session.
        Session.Remove("RecordLockAssetID")
        Session.Remove("RecordLockAssetIDTryAndGetLock")

        Tier1.Items.Clear()
        ' Tier1 was just cleared, so this check always passes and the product list is rebuilt on
        ' every call.
        If Tier1.Items.Count < 1 Then
            Dim tempListItem As listitem
            Tier1.Items.Add("")
            Dim ea
            ea = CreateObject("EasyAccess.biz")

            Dim c As Object
            ' The query gets distinct Product values, via Group by, from categorizations that
            ' belong to the Asset module or have no module. A row is kept when its Company is
            ' blank or names a group the login is a member of. The login ID's single quotes are
            ' doubled so the value stays inside the SQL string literal. At most 9999 rows are
            ' returned, sorted by Product ascending.
            c = ea.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule is Null or EAModule = '') and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim tempRS As Recordset
            tempRS = c

            While (Not tempRS.EOF)
                ' Rows with a null Product are skipped. Each product name serves as both the
                ' item's text and its value.
                If Not IsDBNull(tempRS.Fields("Product").Value) Then
                    tempListItem = New ListItem(tempRS.Fields("Product").Value, tempRS.Fields("Product").Value)
                    Tier1.Items.Add(tempListItem)
                End If
                tempRS.MoveNext()
            End While
            tempRS.Close()
            ea = Nothing
        End If

        Dim CompanyListItem As ListItem
        Company.Items.Clear()
        CompanyListItem = New ListItem("", "")
        Company.Items.Add(CompanyListItem)

        Dim companyBizObject
        companyBizObject = CreateObject("EasyAccess.biz")

        Dim companies As Recordset
        ' Company is cleared first, so each call leaves one blank entry and one copy of the
        ' companies.
        companies = companyBizObject.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

        While (Not companies.EOF)
            ' Company names are shown as text, and the CompanyID is kept as the item value.
            CompanyListItem = New ListItem(companies.Fields("CompanyName").Value, companies.Fields("CompanyID").Value)
            Company.Items.Add(CompanyListItem)
            companies.MoveNext()
        End While
        companies.Close()
        companyBizObject = Nothing

        Dim p As Integer

        Dim i As Object

        ' Each location list starts with a single blank entry whose value is 0. The counter p then
        ' tracks the index of the last added item, so Items(p) addresses the row just added. For
        ' example, the first non-null row gives p = 1 and fills Items(1).
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add("")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0

        p = 0

        i = CreateObject("EasyAccess.biz")
        Dim j As Object, iRS As Recordset
        ' Only business units not tied to any company are loaded, meaning CompanyID is 0 or Null.
        j = i.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        iRS = j

        If Not iRS.EOF Then
            iRS.MoveFirst()

            Do While Not iRS.EOF
                ' Rows with a null name are skipped without advancing p, so p keeps matching the
                ' item indexes.
                If Not IsDBNull(iRS.Fields("BusinessUnitName").Value) Then
                    p = p + 1
                    BusinessUnit.Items.Add(iRS.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(p).Text = iRS.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(p).Value = iRS.Fields("BusinessUnitID").Value
                End If
                iRS.MoveNext()
            Loop
        End If
        iRS.Close()
        i = Nothing

        If BusinessUnit.Items.Count < 1 Then
            Dim BordListItem As ListItem = New ListItem(" ", 0)
            BusinessUnit.Items.Add(BordListItem)
        End If

        AssetSite.Items.Clear()
        AssetSite.Items.Add("")
        AssetSite.Items(0).Text = " "
        AssetSite.Items(0).Value = 0
        p = 0

        i = CreateObject("EasyAccess.biz")
        ' Sites are loaded only when they belong to neither a business unit nor a company.
        j = i.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        iRS = j

        If Not iRS.EOF Then
            iRS.MoveFirst()

            Do While Not iRS.EOF
                If Not IsDBNull(iRS.Fields("SiteName").Value) Then
                    p = p + 1
                    AssetSite.Items.Add(iRS.Fields("SiteName").Value)
                    AssetSite.Items(p).text = iRS.Fields("SiteName").Value
                    AssetSite.Items(p).value = iRS.Fields("SiteID").Value
                End If
                iRS.MoveNext()
            Loop
        End If
        iRS.Close()
        i = Nothing

        If AssetSite.Items.Count < 1 Then
            Dim tmpFavoriteListItem As ListItem = New ListItem(" ", 0)
            AssetSite.Items.Add(tmpFavoriteListItem)
        End If

        Organization.Items.Clear()
        Organization.Items.Add("")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        p = 0

        i = CreateObject("EasyAccess.biz")
        ' Organizations are loaded only when no site, business unit or company is set on them.
        j = i.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        iRS = j

        If Not iRS.EOF Then
            iRS.MoveFirst()

            Do While Not iRS.EOF
                If Not IsDBNull(iRS.Fields("OrganizationName").Value) Then
                    p = p + 1
                    Organization.Items.Add(iRS.Fields("OrganizationName").Value)
                    Organization.Items(p).Text = iRS.Fields("OrganizationName").Value
                    Organization.Items(p).Value = iRS.Fields("OrganizationID").Value
                End If
                iRS.MoveNext()
            Loop
        End If
        iRS.Close()
        i = Nothing

        If Organization.Items.Count < 1 Then
            Dim tmpOrganizationListItem As ListItem = New ListItem(" ", 0)
            Organization.Items.Add(tmpOrganizationListItem)
        End If

        Department.Items.Clear()
        Department.Items.Add("")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        p = 0

        i = CreateObject("EasyAccess.biz")
        ' Departments are loaded only when all four parent keys (company, business unit, site,
        ' organization) are 0 or Null.
        j = i.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        iRS = j
        If Not iRS.EOF Then
            iRS.MoveFirst()

            Do While Not iRS.EOF
                If Not IsDBNull(IRS.Fields("DepartmentName").Value) Then
                    p = p + 1
                    Department.Items.Add(iRS.Fields("DepartmentName").Value)
                    Department.Items(p).Text = IRS.Fields("DepartmentName").Value
                    Department.Items(p).Value = IRS.Fields("DepartmentID").Value
                End If
                iRS.MoveNext()
            Loop
        End If
        iRS.Close()
        i = Nothing
        If Department.Items.Count < 1 Then
            Dim DepartmentListItem As ListItem = New ListItem(" ", 0)
            Department.Items.Add(DepartmentListItem)
        End If


        AssignedTo.Items.Clear()
        ' The assignee list starts with one blank entry, so "no assignee" is always a valid
        ' selection.
        AssignedTo.Items.Add(" ")

        Dim contactBizObject As Object
        contactBizObject = CreateObject("EasyAccess.biz")

        Dim contacts As RecordSet
        ' A login of type "Contact" is offered only its own ContactID. Every other login type gets
        ' the full contact list ("1=1").
        If Session("LoginType") = "Contact" Then

            contacts = contactBizObject.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            contacts = contactBizObject.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        ' The recordset is sorted by ContactID. Each ID becomes both the text and the value of its
        ' list item.
        contacts.Sort = "ContactID Asc"
        If Not contacts.EOF Then contacts.MoveFirst()
        Do Until contacts.EOF
            AssignedTo.Items.Add(New ListItem(contacts.Fields("ContactID").Value))
            contacts.MoveNext()
        Loop
        contacts.Close()

        contactBizObject = Nothing

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")

        ' With no asset loaded, the buttons that open per-asset sections are disabled. Audit and
        ' AssetAttachments are included here along with the others.
        Components.Enabled = False
        Attributes.Enabled = False
        Financing.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Audit.Enabled = False
        Licenses.Enabled = False
        AssetAttachments.Enabled = False
        ' Each caption is read from Application("Item") using a key made of the session language,
        ' a space and the label name. Bold is switched off on every tab so that none appears
        ' selected.
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        SearchButton.Font.Bold = False
        Assets.Text = Application("Item")(Session("Language") & " Assets")
        Assets.Font.Bold = False
        Components.Text = Application("Item")(Session("Language") & " Components")
        Components.Font.Bold = False
        Attributes.Text = Application("Item")(Session("Language") & " Attributes")
        Attributes.Font.Bold = False
        Financing.Text = Application("Item")(Session("Language") & " Finances")
        Financing.Font.Bold = False
        AssetAttachments.Text = Application("Item")(Session("Language") & " Attachments")
        AssetAttachments.Font.Bold = False
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Associations.Font.Bold = False
        Audit.Text = Application("Item")(Session("Language") & " Audit")
        Audit.Font.Bold = False
        Licenses.Text = Application("Item")(Session("Language") & " Licenses")
        Licenses.Font.Bold = False
        SaveAsset.Text = Application("Item")(Session("Language") & " Save")
        ' ClearDirtyData runs last, after every control has been reset, so the freshly cleared
        ' values are not flagged as user edits.
        ClearDirtyData()

' The normal path falls through this label as well, so both a successful run and a trapped error
' simply end the procedure here.
Clear_InfoError:
    End Sub
End Class
