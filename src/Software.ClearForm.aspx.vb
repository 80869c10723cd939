' Resets the software form to a blank state and rebuilds its lookup lists. Clear_Info first
' deletes the record lock this login holds on the current software record, then blanks text boxes
' and dropdown selections, and finally refills the category, company, business unit, site,
' organization, department and assigned-to lists. Each list is filled from a Recordset returned by
' a late-bound EasyAccess.biz object, and each Recordset is closed before the variable is reused.
' Session values drive the process: LoginID and LoginType go with every query, Language selects
' button captions, and the RecordLockSoftwareID keys identify the lock.
#If DEBUG Then
Imports system.IO
#End If
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Object
Imports System.EventArgs
Imports System.Web.UI.WebControls
Partial Public Class Software
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Runs the whole reset in order: lock release, field blanking, then list reloads, so a failure
    ''' in any step stops all steps after it.
    ''' </summary>
    Private Sub Clear_Info()

        ' Errors are trapped only when Tracing is exactly "False". A trapped error jumps to
        ' err_Renamed and the method returns with lists possibly half-filled; otherwise the error
        ' reaches the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo err_Renamed
        End If

        Dim Recordset As New ADODB.Recordset
        Dim Bypasslock As Boolean
        Dim SQL As String
        SQL = Session("LoginID")

        ' Releases the lock only when a locked record ID is in session. The filter limits the
        ' delete to this module and this owner, with single quotes in LoginID doubled, so O'Neil
        ' becomes O''Neil in the SQL text.
        If Not IsNothing(Session.Item("RecordLockSoftwareID")) Then
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            Bypasslock = objBiz.EADelete("RecordLock", "EAModuleID = " & Session.Item("RecordLockSoftwareID") & " And EAModule = 'Software' And LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing
        End If

        DBID.Text = ""
        SoftwareName.Text = ""

        ' Setting the first item's text to empty and selecting it shows a blank choice without
        ' removing the item from the list.
        AssignedTo.Items(0).Text = ""
        AssignedTo.SelectedIndex = 0
        Status.Items(0).Text = ""
        Status.SelectedIndex = 0

        AssignedTo.Items(0).Text = ""
        AssignedTo.Items(0).Value = ""
        AssignedTo.SelectedIndex = 0
        Priority.Items(0).Text = ""
        Priority.Items(0).Value = ""
        Priority.SelectedIndex = 0
        TagNumber.Text = ""
        ModelNumber.Text = ""
        PartNumber.Text = ""
        StatusReason.Items(0).Text = ""
        StatusReason.SelectedIndex = 0
        SerialNumber.Text = ""
        AuditDate.Text = ""
        LastModifiedDate.Text = ""
        Tier1.Items(0).Text = ""
        Tier1.SelectedIndex = 0
        ' The lower tiers are cut down to one blank entry rather than just reselected, so no
        ' options from the previous record remain.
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

        ' Captions are read from Application state under the language plus a suffix; with Language
        ' "English" this reads Application("English Save"). Delete is disabled because DBID has
        ' been cleared.
        SaveSoftware.Text = Application(Session("Language") & " Save")
        DeleteSoftware.Enabled = False
        DeleteSoftware.Text = Application(Session("Language") & " Delete")

        Yes.Enabled = False
        No.Enabled = False
        Quantity.Text = ""
        Description.Text = ""
        DownloadURL.Text = ""
        WebSite.Text = ""
        SupportEMail.Text = ""
        SupportPhone.Text = ""
        SupportID.Text = ""
        SupportPassword.Text = ""
        PurchaseDate.Text = ""
        ReceiveDate.Text = ""
        InstallDate.Text = ""
        ExpiryDate.Text = ""
        UpgradeDate.Text = ""
        SupportRenewalDate.Text = ""
        SoftwareNumber.Text = ""

        ' The count check is needed because setting SelectedIndex to 0 on an empty list would
        ' raise an error.
        If Publisher.Items.Count > 0 Then
            Publisher.SelectedIndex = 0
            Publisher.SelectedItem.Text = ""
        End If

        If PublisherContact.Items.Count > 0 Then
            PublisherContact.SelectedIndex = 0
            PublisherContact.SelectedItem.Text = ""
        End If

        If Reseller.Items.Count > 0 Then
            Reseller.SelectedIndex = 0
            Reseller.SelectedItem.Text = ""
        End If

        If ResellerContact.Items.Count > 0 Then
            ResellerContact.SelectedIndex = 0
            ResellerContact.SelectedItem.Text = ""
        End If

        If Support.Items.Count > 0 Then
            Support.SelectedIndex = 0
            Support.SelectedItem.Text = ""
        End If

        If SupportContact.Items.Count > 0 Then
            SupportContact.SelectedIndex = 0
            SupportContact.SelectedItem.Text = ""
        End If
        If SupportType.Items.Count > 0 Then
            SupportType.SelectedIndex = 0
            SupportType.SelectedItem.Text = ""
        End If

        SoftwareTrackingLabel.Text = "Software"
        ' The lock keys are removed only after the lock row has been deleted above, because that
        ' delete reads RecordLockSoftwareID.
        Session.Remove("RecordLockSoftwareID")
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")

        ' Because the list has just been cleared, the block below runs every time.
        Tier1.Items.Clear()
        If Tier1.Items.Count < 1 Then
            Dim objBiz As Object
            Tier1.Items.Add("")
            objBiz = CreateObject("EasyAccess.biz")
            ' Returns distinct Product values for the Asset module or for no module, limited to
            ' rows with no company or a company whose group includes this login. Results are
            ' capped at 9999 and sorted ascending. Null products are skipped.
            Recordset = objBiz.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and ((Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))  Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Recordset.EOF = False Then
                While Not Recordset.EOF
                    If IsDBNull(Recordset.Fields("Product").Value) = False Then
                        Tier1.Items.Add(New ListItem(Recordset.Fields("Product").Value, Recordset.Fields("Product").Value))
                    End If
                    Recordset.MoveNext()
                End While
            End If

            Recordset.Close()
            objBiz = Nothing
        End If

        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")

        Dim objBiz2 As Object

        SaveSoftware.Text = Application(Session("Language") & " Save")
        ' The blank first item has value "" so that no company is selected. Each following item
        ' shows CompanyName and carries CompanyID, with up to 99999 rows.
        Company.Items.Clear()
        Company.Items.Add(New ListItem("", ""))
        objBiz2 = CreateObject("EasyAccess.biz")
        Recordset = objBiz2.EAget("Company", "CompanyID, CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Recordset.EOF = False Then
            While Not Recordset.EOF
                Company.Items.Add(New ListItem(Recordset.Fields("CompanyName").Value, Recordset.Fields("CompanyID").Value))
                Recordset.MoveNext()
            End While
        End If

        Recordset.Close()
        objBiz2 = Nothing

        Dim counter As Integer
        ' Index 0 is a blank placeholder with value 0. counter tracks the index of the item just
        ' added. After the first non-null row, counter is 1 and Items(1) gets that unit's name and
        ' ID. Null-named rows are skipped without incrementing, so indexes stay aligned.
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0
        counter = 0
        objBiz2 = CreateObject("EasyAccess.biz")
        ' Only business units tied to no company (CompanyID 0 or null) are listed.
        Recordset = objBiz2.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not Recordset.EOF Then

            Recordset.MoveFirst()

            Do Until Recordset.EOF
                If IsDBNull(Recordset.Fields("BusinessUnitName").Value) = False Then
                    counter = counter + 1
                    BusinessUnit.Items.Add(Recordset.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(counter).Text = Recordset.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(counter).Value = Recordset.Fields("BusinessUnitID").Value
                End If
                Recordset.MoveNext()
            Loop
        End If

        Recordset.Close()
        objBiz2 = Nothing

        ' Guarantees at least one item, a blank with value 0, so index 0 can always be selected.
        If BusinessUnit.Items.Count < 1 Then
            BusinessUnit.Items.Add(New ListItem(" ", 0))
        End If


        ' Uses the same placeholder-and-counter pattern as BusinessUnit, listing only sites tied
        ' to no business unit and no company.
        SoftwareSite.Items.Clear()
        SoftwareSite.Items.Add(" ")
        SoftwareSite.Items(0).Text = " "
        SoftwareSite.Items(0).Value = 0
        counter = 0
        objBiz2 = CreateObject("EasyAccess.biz")
        Recordset = objBiz2.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not Recordset.EOF Then

            Recordset.MoveFirst()

            Do Until Recordset.EOF
                If IsDBNull(Recordset.Fields("SiteName").Value) = False Then
                    counter = counter + 1
                    SoftwareSite.Items.Add(Recordset.Fields("SiteName").Value)
                    SoftwareSite.Items(counter).Text = Recordset.Fields("SiteName").Value
                    SoftwareSite.Items(counter).Value = Recordset.Fields("SiteID").Value
                End If
                Recordset.MoveNext()
            Loop
        End If

        Recordset.Close()
        objBiz2 = Nothing

        If SoftwareSite.Items.Count < 1 Then
            SoftwareSite.Items.Add(New ListItem(" ", 0))
        End If


        ' Lists only organizations with no site, business unit or company, using value 0 for the
        ' blank entry.
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        counter = 0
        objBiz2 = CreateObject("EasyAccess.biz")
        Recordset = objBiz2.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not Recordset.EOF Then

            Recordset.MoveFirst()

            Do Until Recordset.EOF
                If IsDBNull(Recordset.Fields("OrganizationName").Value) = False Then
                    counter = counter + 1
                    Organization.Items.Add(Recordset.Fields("OrganizationName").Value)
                    Organization.Items(counter).Text = Recordset.Fields("OrganizationName").Value
                    Organization.Items(counter).Value = Recordset.Fields("OrganizationID").Value
                End If
                Recordset.MoveNext()
            Loop
        End If

        Recordset.Close()
        objBiz2 = Nothing

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If


        ' Lists only departments tied to none of the four higher levels (company, business unit,
        ' site, organization).
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        counter = 0
        objBiz2 = CreateObject("EasyAccess.biz")
        Recordset = objBiz2.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not Recordset.EOF Then

            Recordset.MoveFirst()

            Do Until Recordset.EOF
                If IsDBNull(Recordset.Fields("DepartmentName").Value) = False Then
                    counter = counter + 1
                    Department.Items.Add(Recordset.Fields("DepartmentName").Value)
                    Department.Items(counter).Text = Recordset.Fields("DepartmentName").Value
                    Department.Items(counter).Value = Recordset.Fields("DepartmentID").Value
                End If
                Recordset.MoveNext()
            Loop
        End If

        Recordset.Close()
        objBiz2 = Nothing

        If Department.Items.Count < 1 Then
            Department.Items.Add(New ListItem(" ", 0))
        End If


        ' The list is rebuilt from scratch, so the blanking done earlier is replaced by a single
        ' blank entry followed by contacts.
        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")
        objBiz2 = CreateObject("EasyAccess.biz")
        ' Contact logins see only their own ContactID; every other login type gets all contacts,
        ' filtered only by what getContactList applies itself.
        If Session("LoginType") = "Contact" Then
            Recordset = objBiz2.getContactList("ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            Recordset = objBiz2.getContactList("1=1", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' ADO sorts the returned rows by ContactID on the client, since getContactList takes no
        ' order argument here.
        Recordset.Sort = "ContactID Asc"
        ' MoveFirst is skipped on an empty recordset, where it would raise an error.
        If Recordset.EOF = False Then
            Recordset.MoveFirst()
        End If

        Do Until Recordset.EOF
            ' Each item's text and value are both the ContactID.
            AssignedTo.Items.Add(New ListItem(Recordset.Fields("ContactID").Value))
            Recordset.MoveNext()
        Loop

        Recordset.Close()
        objBiz2 = Nothing


' Target of the error trap; jumping here skips any remaining steps, including closing the open
' Recordset.
err_Renamed:
    End Sub
#End Region


End Class
