' When the company selection changes, this handler rebuilds the page's dependent lookup lists from
' recordsets returned by the EasyAccess.biz COM object's EAGet method. The lists are business
' unit, site, organization, department, product and contact. One filter string, strWhere, begins
' as a company condition. When the company text is blank, it gains an "ID is 0 or null" clause
' after each list is filled, so each later query is narrowed by the levels before it. Each
' ID-valued list starts with a blank item valued "0", while the product and contact lists put the
' previously selected text first.
Imports System.Web.UI.WebControls
Imports ADODB

Partial Class Change
    Inherits System.Web.UI.Page

    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        Dim strProduct As String
        Dim strContact As String
        Dim strWhere As String

        ' The error handler is installed only when Session("Tracing") is exactly "False". In any
        ' other state, errors surface normally. With the handler on, an error jumps to
        ' ErrorHandler and leaves any list that was being filled partly built.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' This repeats the logged-in check but abandons the session before redirecting, so no
        ' session state survives the timeout path.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Rstemp = New ADODB.Recordset
        Dim j
        Dim biz
        Dim strLastProduct As String

        j = 0
        strLastProduct = ""
        ' strWhere is assigned only when a company item is selected. A blank company matches rows
        ' with no company (CompanyID 0 or null). A named company is matched by name with quotes
        ' doubled, so O'Brien becomes 'O''Brien'.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                strWhere = "(CompanyID = 0 or CompanyID is Null) "
            Else
                strWhere = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        ' *** Setup Business Unit Drop down List ***
        BusinessUnit.Items.Clear()
        ' The blank placeholder sits at index 0. Because j starts at 0 and is incremented before
        ' each add, Items(j) always addresses the item just added.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = "0"

        ' *** Do Business Unit Lookup with external DLL ***
        j = 0
        biz = CreateObject("EasyAccess.biz")
        ' The business unit query uses the company filter alone, with rows ordered by name. The
        ' login type, login ID and session ID are passed to EAGet with every lookup.
        Rstemp = biz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", strWhere, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Rstemp.EOF Then
            Rstemp.MoveFirst()
            Do While Not Rstemp.EOF
                ' j advances only when a row is actually added. Skipping a null name therefore
                ' keeps the index aligned with the list.
                If Not IsDBNull(Rstemp.Fields("BusinessUnitName").Value) Then 'Prevents DB nulls from getting into dropdown as a blank value
                    j = j + 1
                    BusinessUnit.Items.Add(Rstemp.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items(j).Text = Rstemp.Fields("BusinessUnitName").Value
                    ' The ListItem value becomes the row's ID, while the visible text is its name.
                    BusinessUnit.Items(j).Value = Rstemp.Fields("BusinessUnitID").Value
                End If
                Rstemp.MoveNext()
            Loop
        End If
        Rstemp.Close()
        biz = Nothing
        ' For a blank company, this clause is appended, so sites must also have no business unit.
        ' Example: strWhere becomes "(CompanyID = 0 or CompanyID is Null)  and (BusinessUnitID = 0
        ' or BusinessUnitID is Null) ". For a named company, strWhere is unchanged and sites are
        ' filtered by company name only.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                strWhere = strWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If

        ' *** Setup Site Drop down List ***
        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items(0).Text = " "
        SiteDropDown.Items(0).Value = "0"

        ' *** Do Site Lookup with external DLL ***
        j = 0
        biz = CreateObject("EasyAccess.biz")

        ' The site query reuses the possibly extended strWhere built from the company and business
        ' unit steps.
        Rstemp = biz.EAGet("Site", "SiteID, SiteName", strWhere, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Rstemp.EOF Then
            Rstemp.MoveFirst()
            Do While Not Rstemp.EOF
                If Not IsDBNull(Rstemp.Fields("SiteName").Value) Then 'Prevents DB nulls from getting into dropdown as a blank value
                    j = j + 1
                    SiteDropDown.Items.Add(Rstemp.Fields("SiteName").Value)
                    SiteDropDown.Items(j).Text = Rstemp.Fields("SiteName").Value
                    SiteDropDown.Items(j).Value = Rstemp.Fields("SiteID").Value
                End If
                Rstemp.MoveNext()
            Loop
        End If
        Rstemp.Close()
        biz = Nothing

        If SiteDropDown.Items.Count < 1 Then
            SiteDropDown.Items.Add(New ListItem(" ", "0"))
        End If

        ' For a blank company, a site clause is added, so organizations must also lack a company,
        ' business unit and site.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                strWhere = strWhere & " and (SiteID = 0 or SiteID is Null) "
            End If
        End If

        ' *** Setup Organization Drop down List ***
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = "0"

        ' *** Do Organization Lookup with external DLL ***
        j = 0
        biz = CreateObject("EasyAccess.biz")
        Rstemp = biz.EAGet("Organization", "OrganizationID, OrganizationName", strWhere, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Rstemp.EOF Then
            Rstemp.MoveFirst()
            Do While Not Rstemp.EOF
                If Not IsDBNull(Rstemp.Fields("OrganizationName").Value) Then 'Prevents DB nulls from getting into dropdown as a blank value
                    j = j + 1
                    Organization.Items.Add(Rstemp.Fields("OrganizationName").Value)
                    Organization.Items(j).Text = Rstemp.Fields("OrganizationName").Value
                    Organization.Items(j).Value = Rstemp.Fields("OrganizationID").Value
                End If
                Rstemp.MoveNext()
            Loop
        End If
        Rstemp.Close()
        biz = Nothing

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", "0"))
        End If

        ' For a blank company, an organization clause is added, so the department query below
        ' carries all four null-or-zero conditions.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                strWhere = strWhere & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        ' *** Setup Department Drop down List ***
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = "0"

        ' *** Do Department Lookup with external DLL ***
        j = 0
        biz = CreateObject("EasyAccess.biz")

        ' The department lookup is the last one driven by strWhere. The product and contact
        ' queries that follow build their own filters.
        Rstemp = biz.EAGet("Department", "DepartmentID, DepartmentName", strWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Rstemp.EOF Then
            Rstemp.MoveFirst()
            Do While Not Rstemp.EOF
                If Not IsDBNull(Rstemp.Fields("DepartmentName").Value) Then 'Prevents DB nulls from getting into dropdown as a blank value
                    j = j + 1
                    Department.Items.Add(Rstemp.Fields("DepartmentName").Value)
                    Department.Items(j).Text = Rstemp.Fields("DepartmentName").Value
                    Department.Items(j).Value = Rstemp.Fields("DepartmentID").Value
                End If
                Rstemp.MoveNext()
            Loop
        End If
        Rstemp.Close()
        biz = Nothing

        ' *** Setup Product Drop down List ***
        If Not IsNothing(Product.SelectedItem) Then
            ' The previously selected product text is saved before Clear and re-added at index 0,
            ' so the user's choice stays first, followed by a blank item.
            strProduct = Product.SelectedItem.Text
        End If
        Product.Items.Clear()
        Product.Items.Add(strProduct)
        Product.Items.Add(" ")

        ' *** Do Product Lookup with external DLL ***
        strLastProduct = ""
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            biz = CreateObject("EasyAccess.biz")
            ' Products come from Categorizations rows for the Change module or no module. Their
            ' company must match the selected name, be empty, or be a group name the login belongs
            ' to. "Group by Product" is appended to the filter text so each product is returned
            ' once.
            Rstemp = biz.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rstemp.EOF Then Rstemp.MoveFirst()
            Do While Not Rstemp.EOF
                If Not IsDBNull(Rstemp.Fields("Product").Value) Then 'Prevents DB nulls from getting into dropdown as a blank value
                    ' Consecutive equal values are skipped by comparing each row with the previous
                    ' one. This depends on the "Product Asc" ordering placing equal values next to
                    ' each other.
                    If strLastProduct <> Rstemp.Fields("Product").Value Then
                        Product.Items.Add(Rstemp.Fields("Product").Value)
                    End If
                    strLastProduct = Rstemp.Fields("Product").Value
                End If
                Rstemp.MoveNext()
            Loop
            Rstemp.Close()
            biz = Nothing
        End If

        ' *** Setup Contact Drop down List ***
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Not IsNothing(ContactID.SelectedItem) Then
                ' The current contact is kept only when its text is non-blank. Otherwise
                ' strContact stays unset when it is re-added at index 0.
                If Trim(ContactID.SelectedItem.Text) <> "" Then
                    strContact = ContactID.SelectedItem.Text
                End If
            End If
            ContactID.Items.Clear()
            ContactID.Items.Add(strContact)
            ContactID.Items.Add(" ")

            ' *** Do Contact Lookup with external DLL ***
            strLastProduct = ""
            biz = CreateObject("EasyAccess.biz")
            ' Contacts are filtered only by the selected company name, independent of strWhere,
            ' and are ordered by ContactID.
            Rstemp = biz.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rstemp.EOF Then Rstemp.MoveFirst()
            Do While Not Rstemp.EOF
                If Not IsDBNull(Rstemp.Fields("ContactID").Value) Then 'Prevents DB nulls from getting into dropdown as a blank value
                    If strLastProduct <> Rstemp.Fields("ContactID").Value Then
                        ContactID.Items.Add(Rstemp.Fields("ContactID").Value)
                    End If
                    strLastProduct = Rstemp.Fields("ContactID").Value
                End If
                Rstemp.MoveNext()
            Loop
            Rstemp.Close()
            biz = Nothing
        End If
        'Now set the focus to the BusinessUnit
        SetFocus(Me.BusinessUnit)

        Exit Sub


' The handler has no body. A trapped error ends the event silently, without a message or redirect.
ErrorHandler:
    End Sub

End Class
