Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.HttpContext
Imports System.Data.SqlTypes

Partial Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the lists below the company when its selection changes. Business unit, site,
    ''' organization and department are each reloaded with the same Filter, then products and
    ''' contacts are reloaded with the earlier selection kept as the first entry.
    ''' </summary>
    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        ' When the session value Tracing is the string "False", any runtime error jumps to
        ' ErrorTrap at the end, and every later list keeps whatever state it had reached.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap
        ' A missing LoggedIn value sends the user to the login page with a timeout flag before any
        ' list is touched.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim tempProduct, tempContact As String
        Dim Filter As String
        Dim Biz
        Dim rst As ADODB.Recordset = New ADODB.Recordset
        Dim DepartmentIndex As Object = 0
        Dim BusinessUnitIndex As Object = 0
        Dim OrgIndex As Object = 0
        Dim SiteIndex As Object = 0
        Dim AddItem As String = ""

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            ' A selection whose text is empty after trimming means "no company", so the lists are
            ' limited to entries with company 0 or null.
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                Filter = "(CompanyID = 0 or CompanyID is Null) "
            Else
                ' Single quotes in the company name are doubled so it stays inside its SQL string
                ' literal, e.g. a'b becomes a''b.
                Filter = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        ' -- Populate the Business Unit dropdown
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        ' The blank first entry carries value 0, the same value the blank-company filters treat as
        ' "no parent".
        BusinessUnit.Items(0).Value = 0

        ' The index tracks the item just added. The blank entry sits at index 0, so the first
        ' named row lands at index 1, and rows with a null name are skipped without advancing it.
        BusinessUnitIndex = 0
        Biz = CreateObject("EasyAccess.biz")
        rst = Biz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", Filter, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rst.EOF Then
            rst.MoveFirst()
            Do While Not rst.EOF
                If Not IsDBNull(rst.Fields("BusinessUnitName").Value) Then
                    BusinessUnitIndex += 1
                    BusinessUnit.Items.Add(rst.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(BusinessUnitIndex).Text = rst.Fields("BusinessUnitName").Value
                    BusinessUnit.Items(BusinessUnitIndex).Value = rst.Fields("BusinessUnitID").Value
                End If
                rst.MoveNext()
            Loop
        End If
        rst.Close()
        Biz = Nothing
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            ' Only for a blank company does the filter grow at each level. For a blank company,
            ' the site query then reads "(CompanyID = 0 or CompanyID is Null) and (BusinessUnitID
            ' = 0 or BusinessUnitID is Null)". For a named company, the same CompanyName filter is
            ' reused for every level.
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then Filter &= " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        End If

        ' -- Populate the Site dropdown
        TaskSite.Items.Clear()
        TaskSite.Items.Add(" ")
        TaskSite.Items(0).Text = " "
        TaskSite.Items(0).Value = 0

        SiteIndex = 0
        Biz = CreateObject("EasyAccess.biz")
        rst = Biz.EAGet("Site", "SiteID, SiteName", Filter, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rst.EOF Then
            rst.MoveFirst()
            Do While Not rst.EOF
                If Not IsDBNull(rst.Fields("SiteName").Value) Then
                    SiteIndex += 1
                    TaskSite.Items.Add(rst.Fields("SiteName").Value)
                    TaskSite.Items(SiteIndex).Text = rst.Fields("SiteName").Value
                    TaskSite.Items(SiteIndex).Value = rst.Fields("SiteID").Value
                End If
                rst.MoveNext()
            Loop
        End If
        rst.Close()
        Biz = Nothing

        If TaskSite.Items.Count < 1 Then
            TaskSite.Items.Add(New ListItem(" ", 0))
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            ' Adds the site condition, so organizations for a blank company must also have no
            ' business unit and no site.
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then Filter &= " and (SiteID = 0 or SiteID is Null) "
        End If

        ' -- Populate the Organization dropdown
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        OrgIndex = 0
        Biz = CreateObject("EasyAccess.biz")
        rst = Biz.EAGet("Organization", "OrganizationID, OrganizationName", Filter, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rst.EOF Then
            rst.MoveFirst()
            Do While Not rst.EOF
                If Not IsDBNull(rst.Fields("OrganizationName").Value) Then
                    OrgIndex += 1
                    Organization.Items.Add(rst.Fields("OrganizationName").Value)
                    Organization.Items(OrgIndex).Text = rst.Fields("OrganizationName").Value
                    Organization.Items(OrgIndex).Value = rst.Fields("OrganizationID").Value
                End If
                rst.MoveNext()
            Loop
        End If
        rst.Close()
        Biz = Nothing

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            ' Adds the organization condition, so departments for a blank company must have all
            ' four parent keys 0 or null.
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then Filter &= " and (OrganizationID = 0 or OrganizationID is Null) "
        End If

        ' -- Populate the Department dropdown
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

        DepartmentIndex = 0
        Biz = CreateObject("EasyAccess.biz")
        rst = Biz.EAGet("Department", "DepartmentID, DepartmentName", Filter, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rst.EOF Then
            rst.MoveFirst()
            Do While Not rst.EOF
                If Not IsDBNull(rst.Fields("DepartmentName").Value) Then
                    DepartmentIndex += 1
                    Department.Items.Add(rst.Fields("DepartmentName").Value)
                    Department.Items(DepartmentIndex).Text = rst.Fields("DepartmentName").Value
                    Department.Items(DepartmentIndex).Value = rst.Fields("DepartmentID").Value
                End If
                rst.MoveNext()
            Loop
        End If
        rst.Close()
        Biz = Nothing

        ' -- Reload the product list
        If Not IsNothing(Product.SelectedItem) Then
            ' The current product text is saved before the clear, so the user's choice survives as
            ' the first entry, ahead of the blank one.
            tempProduct = Product.SelectedItem.Text
        End If
        Product.Items.Clear()

        Product.Items.Add(tempProduct)
        Product.Items.Add(" ")

        AddItem = ""
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Biz = CreateObject("EasyAccess.biz")
            ' Products come from categorizations for the Change module or with no module. Each
            ' must belong to the chosen company, to no company, or to a company named after a
            ' group this login belongs to.
            rst = Biz.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rst.EOF Then rst.MoveFirst()
            Do While Not rst.EOF
                If Not IsDBNull(rst.Fields("Product").Value) Then
                    ' Rows arrive sorted by product, so equal names are adjacent. Comparing with
                    ' the last added name drops repeats, e.g. A, A, B adds A and B once each.
                    If AddItem <> rst.Fields("Product").Value Then
                        Product.Items.Add(rst.Fields("Product").Value)
                    End If
                    AddItem = rst.Fields("Product").Value
                End If
                rst.MoveNext()
            Loop
            rst.Close()
            Biz = Nothing
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then

            If Not IsNothing(ContactID.SelectedItem) Then
                ' A contact is carried over only when its text is non-blank. Otherwise the first
                ' entry gets no saved contact.
                If Trim(ContactID.SelectedItem.Text) <> "" Then tempContact = ContactID.SelectedItem.Text
            End If
            ' -- Reload the contact list
            ContactID.Items.Clear()
            ContactID.Items.Add(tempContact)
            ContactID.Items.Add(" ")
            AddItem = ""

            Biz = CreateObject("EasyAccess.biz")
            ' Contacts are those whose company name matches the selection, with the same quote
            ' doubling and the same skipping of adjacent repeats as the product list.
            rst = Biz.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rst.EOF Then rst.MoveFirst()
            Do While Not rst.EOF
                If Not IsDBNull(rst.Fields("ContactID").Value) Then
                    If AddItem <> rst.Fields("ContactID").Value Then
                        ContactID.Items.Add(rst.Fields("ContactID").Value)
                    End If
                    AddItem = rst.Fields("ContactID").Value
                End If
                rst.MoveNext()
            Loop
            rst.Close()
            Biz = Nothing
        End If

        ' Focus moves to the business unit list, the first level the new company affects.
        SetFocus(BusinessUnit)
ErrorTrap:
    End Sub
End Class
