' Fills the incident form from a contact whenever the contact drop-down changes. It copies the
' contact's name, phone, e-mail and address into text boxes. It then rebuilds the company,
' business unit, site, organization and department lists as a cascade: each list's filter reads
' the selection left in the list above it. Finally it reloads the asset list for that contact and
' the product list for the chosen company. Every lookup goes through a late-bound business
' object's EAGet, which takes a table, a column list, a filter, a row limit and a sort order,
' followed by the session's login type, login ID and session ID.
Imports System.Web.UI.WebControls

Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles postbacks from ContactID, so it runs only when the user picks a different contact.
    ''' The selected item's Value is used as the contact key.
    ''' </summary>
    Private Sub ContactID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactID.SelectedIndexChanged
        ' With this handler active, any runtime error jumps to the label at the end and leaves the
        ' sub. Controls filled before the error keep their new contents.
        On Error GoTo ContactID_SelectedIndexChanged_error
        Dim ContactOBJ As Object
        Dim myDataRow As DataRow
        Dim ContactDS As DataSet
        Dim SubRow As DataRow
        Dim SubDS As DataSet
        Dim ID As String
        Dim SearchValue As String
        Dim SQLProduct As String
        Dim PrevProduct As String
        Dim TempProduct As String

        ' When tracing is switched off in the session, the handler is cleared, so errors propagate
        ' to ASP.NET instead of being swallowed.
        If Session("Tracing") = "False" Then On Error GoTo 0

        ' A missing LoggedIn session value is treated as an expired session, and the user is sent
        ' to the login page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Doubling single quotes keeps the key inside the quoted SQL literal, so O'Brien becomes
        ' O''Brien.
        ID = Replace(ContactID.SelectedItem.Value, "'", "''")

        ContactOBJ = CreateObject("BizClass.NET")
        ' Asks for all columns of the contact with this ID and caps the result at one row.
        ContactDS = ContactOBJ.EAGet("Contact", "*", "ContactID = '" & ID & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' If no contact matches, the data set and object are released and every field keeps its
        ' current value.
        If ContactDS.Tables(0).Rows.Count < 1 Then
            ContactDS.Dispose()
            ContactOBJ = Nothing
            Exit Sub
        End If

        ' Only the first row is used; the row limit of 1 makes it the only row.
        myDataRow = ContactDS.Tables(0).Rows(0)

        ' Each contact column is copied into its text box as a string, and ToString turns a DBNull
        ' column into an empty string.
        If IsDBNull(myDataRow.Item("FirstName").ToString()) = False Then
            FirstName.Text = myDataRow.Item("FirstName").ToString()
        End If
        If IsDBNull(myDataRow.Item("LastName").ToString()) = False Then
            LastName.Text = myDataRow.Item("LastName").ToString()
        End If
        If IsDBNull(myDataRow.Item("Phone").ToString()) = False Then
            Phone.Text = myDataRow.Item("Phone").ToString()
        End If
        If IsDBNull(myDataRow.Item("EMail").ToString()) = False Then
            EMail.Text = myDataRow.Item("EMail").ToString()
        End If
        If IsDBNull(myDataRow.Item("StreetAddress").ToString()) = False Then
            Address.Text = myDataRow.Item("StreetAddress").ToString()
        End If
        If IsDBNull(myDataRow.Item("City").ToString()) = False Then
            City.Text = myDataRow.Item("City").ToString()
        End If
        If IsDBNull(myDataRow.Item("StateProv").ToString()) = False Then
            ' The state is written into the first existing item instead of being added as a new
            ' one. This assumes State already holds at least one item, and it makes that item the
            ' selection.
            State.Items(0).Text = myDataRow.Item("StateProv").ToString()
            State.Items(0).Value = myDataRow.Item("StateProv").ToString()
            State.SelectedIndex = 0
        End If
        If IsDBNull(myDataRow.Item("PCode").ToString()) = False Then
            Zip.Text = myDataRow.Item("PCode").ToString()
        End If

        ' Records the product currently shown so it can be put back after the product list is
        ' rebuilt further down.
        If IsDBNull(myDataRow.Item("CompanyName").ToString()) = False Then
            If IsNothing(Product.SelectedItem) = False Then
                TempProduct = Product.SelectedItem.Text
            End If
        End If

        'CompanyId
        CompanyDropDownList.Items.Clear()
        ' The contact's own company is added first. A freshly filled DropDownList selects its
        ' first item, so this becomes the selection that the business unit filter below reads. For
        ' example, contact company Acme makes Acme the selected item, and only Acme's business
        ' units are then fetched.
        If IsDBNull(myDataRow.Item("CompanyName")) = False Then
            CompanyDropDownList.Items.Add(New ListItem(myDataRow.Item("CompanyName").ToString(), myDataRow.Item("CompanyName").ToString()))
        End If
        ' The blank entry lets the user clear the company. It also becomes the selection when the
        ' contact has no company, which sends the cascade into the unassigned branches below. The
        ' contact's company can show up a second time in the full list that follows.
        CompanyDropDownList.Items.Add(New ListItem("", ""))
        ContactOBJ = CreateObject("BizClass.NET")
        ' Loads every company name (up to 99999 rows) into the list after the contact's value and
        ' the blank.
        SubDS = ContactOBJ.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If SubDS.Tables(0).Rows.Count > 0 Then
            For Each SubRow In SubDS.Tables(0).Rows
                CompanyDropDownList.Items.Add(New ListItem(SubRow.Item("CompanyName").ToString(), SubRow.Item("CompanyName").ToString()))
            Next
        End If
        SubDS.Dispose()
        ContactOBJ = Nothing

        'BusinessUnit
        BusinessUnit.Items.Clear()
        If IsDBNull(myDataRow.Item("BusinessUnitName")) = False Then
            BusinessUnit.Items.Add(New ListItem(myDataRow.Item("BusinessUnitName").ToString(), myDataRow.Item("BusinessUnitName").ToString()))
        End If
        BusinessUnit.Items.Add(New ListItem("", ""))
        ' When a company is selected and not blank, lists the business units that belong to that
        ' company.
        If IsNothing(CompanyDropDownList.SelectedItem) = False Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                ContactOBJ = CreateObject("BizClass.NET")
                SubDS = ContactOBJ.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If SubDS.Tables(0).Rows.Count > 0 Then
                    For Each SubRow In SubDS.Tables(0).Rows
                        If IsDBNull(SubRow.Item("BusinessUnitName")) = False Then
                            BusinessUnit.Items.Add(New ListItem(SubRow.Item("BusinessUnitName").ToString(), SubRow.Item("BusinessUnitName").ToString()))
                        End If
                    Next
                End If
                SubDS.Dispose()
                ContactOBJ = Nothing
            End If
        End If
        ' When the selected company is blank, loads the business units with no company (CompanyID
        ' 0 or null) instead. This reads SelectedItem directly, relying on the list never being
        ' empty after the blank was added.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            ContactOBJ = CreateObject("BizClass.NET")
            SubDS = ContactOBJ.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If SubDS.Tables(0).Rows.Count > 0 Then
                For Each SubRow In SubDS.Tables(0).Rows
                    If IsDBNull(SubRow.Item("BusinessUnitName")) = False Then
                        BusinessUnit.Items.Add(New ListItem(SubRow.Item("BusinessUnitName").ToString(), SubRow.Item("BusinessUnitName").ToString()))
                    End If
                Next
            End If
            SubDS.Dispose()
            ContactOBJ = Nothing
        End If

        'SiteId
        SiteDropDownList.Items.Clear()
        If IsDBNull(myDataRow.Item("SiteName")) = False Then
            SiteDropDownList.Items.Add(New ListItem(myDataRow.Item("SiteName").ToString(), myDataRow.Item("SiteName").ToString()))
        End If
        SiteDropDownList.Items.Add(New ListItem("", ""))
        ' Up to three site queries run in turn. The first adds sites under the selected business
        ' unit, if there is one.
        If IsNothing(BusinessUnit.SelectedItem) = False Then
            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                ContactOBJ = CreateObject("BizClass.NET")
                SubDS = ContactOBJ.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If SubDS.Tables(0).Rows.Count > 0 Then
                    For Each SubRow In SubDS.Tables(0).Rows
                        If IsDBNull(SubRow.Item("SiteName")) = False And IsDBNull(SubRow.Item("SiteName")) = False Then
                            SiteDropDownList.Items.Add(New ListItem(SubRow.Item("SiteName").ToString(), SubRow.Item("SiteName").ToString()))
                        End If
                    Next
                End If
                SubDS.Dispose()
                ContactOBJ = Nothing
            End If
        End If
        ' The second adds sites tied to the selected company that have no business unit, so a
        ' company with both kinds of site lists both groups.
        If IsNothing(CompanyDropDownList.SelectedItem) = False Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                ContactOBJ = CreateObject("BizClass.NET")
                SubDS = ContactOBJ.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If SubDS.Tables(0).Rows.Count > 0 Then
                    For Each SubRow In SubDS.Tables(0).Rows
                        If IsDBNull(SubRow.Item("SiteName")) = False Then
                            SiteDropDownList.Items.Add(New ListItem(SubRow.Item("SiteName").ToString(), SubRow.Item("SiteName").ToString()))
                        End If
                    Next
                End If
                SubDS.Dispose()
                ContactOBJ = Nothing
            End If
        End If
        ' The third runs only when both company and business unit are blank, and loads sites with
        ' no company and no business unit.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
            ContactOBJ = CreateObject("BizClass.NET")
            SubDS = ContactOBJ.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If SubDS.Tables(0).Rows.Count > 0 Then
                For Each SubRow In SubDS.Tables(0).Rows
                    If IsDBNull(SubRow.Item("SiteName")) = False Then
                        SiteDropDownList.Items.Add(New ListItem(SubRow.Item("SiteName").ToString(), SubRow.Item("SiteName").ToString()))
                    End If
                Next
            End If
            SubDS.Dispose()
            ContactOBJ = Nothing
        End If

        'Organization
        Organization.Items.Clear()
        If IsDBNull(myDataRow.Item("OrganizationName")) = False Then
            Organization.Items.Add(New ListItem(myDataRow.Item("OrganizationName").ToString(), myDataRow.Item("OrganizationName").ToString()))
        End If
        Organization.Items.Add(New ListItem("", ""))
        ' Organizations follow the same pattern: those under the selected site first, then
        ' unassigned ones only when every level above is blank.
        If IsNothing(SiteDropDownList.SelectedItem) = False Then
            If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                ContactOBJ = CreateObject("BizClass.NET")
                SubDS = ContactOBJ.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(SiteDropDownList.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If SubDS.Tables(0).Rows.Count > 0 Then
                    For Each SubRow In SubDS.Tables(0).Rows
                        If IsDBNull(SubRow.Item("OrganizationName")) = False Then
                            Organization.Items.Add(New ListItem(SubRow.Item("OrganizationName").ToString(), SubRow.Item("OrganizationName").ToString()))
                        End If
                    Next
                End If
                SubDS.Dispose()
                ContactOBJ = Nothing
            End If
        End If
        ' All three of company, business unit and site must be blank before organizations with
        ' none of them set are added.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDownList.SelectedItem.Text) = "" Then
            ContactOBJ = CreateObject("BizClass.NET")
            SubDS = ContactOBJ.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ContactDS.Tables(0).Rows.Count > 0 Then
                For Each SubRow In SubDS.Tables(0).Rows
                    If IsDBNull(SubRow.Item("OrganizationName")) = False Then
                        Organization.Items.Add(New ListItem(SubRow.Item("OrganizationName").ToString(), SubRow.Item("OrganizationName").ToString()))
                    End If
                Next
            End If
            SubDS.Dispose()
            ContactOBJ = Nothing
        End If

        'Department
        Department.Items.Clear()
        If IsDBNull(myDataRow.Item("DepartmentName")) = False Then
            Department.Items.Add(New ListItem(myDataRow.Item("DepartmentName").ToString(), myDataRow.Item("DepartmentName").ToString()))
        End If
        Department.Items.Add(New ListItem("", ""))
        ' Departments under the selected organization are listed by organization name.
        If IsNothing(Organization.SelectedItem) = False Then
            If Trim(Organization.SelectedItem.Text) <> "" Then
                ContactOBJ = CreateObject("BizClass.NET")
                SubDS = ContactOBJ.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If SubDS.Tables(0).Rows.Count > 0 Then
                    For Each SubRow In SubDS.Tables(0).Rows
                        If IsDBNull(SubRow.Item("DepartmentName")) = False Then
                            Department.Items.Add(New ListItem(SubRow.Item("DepartmentName").ToString(), SubRow.Item("DepartmentName").ToString()))
                        End If
                    Next
                End If
                SubDS.Dispose()
                ContactOBJ = Nothing
            End If
        End If
        ' Unassigned departments are loaded only when all four levels above are blank. Each of the
        ' four IDs must be 0 or null.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDownList.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
            ContactOBJ = CreateObject("BizClass.NET")
            SubDS = ContactOBJ.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If SubDS.Tables(0).Rows.Count > 0 Then
                For Each SubRow In SubDS.Tables(0).Rows
                    If IsDBNull(SubRow.Item("DepartmentName")) = False Then
                        Department.Items.Add(New ListItem(SubRow.Item("DepartmentName").ToString(), SubRow.Item("DepartmentName").ToString()))
                    End If
                Next
            End If
            SubDS.Dispose()
            ContactOBJ = Nothing
        End If
        ' The contact data set is released here so the variable can be reused for the asset and
        ' product queries.
        ContactDS.Dispose()
        ContactOBJ = Nothing

        ' Update Asset
        AssetDropDownList.Items.Clear()
        ' A single-space item leads the asset list so that no asset is preselected.
        AssetDropDownList.Items.Add(" ")
        ContactOBJ = CreateObject("BizClass.NET")
        ' Lists assets whose Owner equals the selected contact key, excluding AssetID 0 and below,
        ' sorted by name. Text and value are the same asset name.
        ContactDS = ContactOBJ.EAGet("Asset", "Asset", "AssetID > 0 and Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 99999, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each myDataRow In ContactDS.Tables(0).Rows
            If IsDBNull(myDataRow.Item("Asset")) = False Then
                AssetDropDownList.Items.Add(myDataRow.Item("Asset").ToString())
            End If
        Next
        ContactDS.Dispose()
        ContactOBJ = Nothing

        ' The product list is rebuilt whenever the company list has a selected item. Because that
        ' list always holds the blank entry, this is the usual path.
        If IsNothing(CompanyDropDownList.SelectedItem) = False And IsNothing(CompanyDropDownList.SelectedItem) = False Then

            PrevProduct = ""
            If IsNothing(Product.SelectedItem) = False Then
                TempProduct = Product.SelectedItem.Text
            End If
            Product.Items.Clear()
            ' The remembered product goes first, so it stays selected after Clear. It is followed
            ' by a blank choice and then the fetched products.
            Product.Items.Add(TempProduct)
            Product.Items.Add(" ")
            PrevProduct = ""
            ContactOBJ = CreateObject("BizClass.NET")
            ' Product filter: categorizations for the Incident module or no module, whose company
            ' is the selected one, empty, or a group the logged-in agent belongs to. The GROUP BY
            ' text is appended to the filter, and up to 9999 rows are read in ascending product
            ' order.
            ContactDS = ContactOBJ.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) And " & "(Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each myDataRow In ContactDS.Tables(0).Rows
                If IsDBNull(myDataRow.Item("Product")) = False Then
                    ' Because rows arrive sorted, equal products sit next to each other. Comparing
                    ' each one with the previous product skips repeats, so rows A, A, B add A and
                    ' then B.
                    If PrevProduct <> myDataRow.Item("Product").ToString() Then
                        Product.Items.Add(myDataRow.Item("Product").ToString())
                    End If
                    PrevProduct = myDataRow.Item("Product").ToString()
                End If
            Next
            ContactDS.Dispose()
            ContactOBJ = Nothing
        End If

        ' Moves the cursor to the Summary field once the contact's details are in place.
        SetFocus(Summary)

        Exit Sub
' Reached only while the handler set at the top is still active. It exits without reporting the
' error.
ContactID_SelectedIndexChanged_error:
        Exit Sub

    End Sub
End Class
