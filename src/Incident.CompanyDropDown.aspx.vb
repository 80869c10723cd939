Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Mail
Imports Microsoft.VisualBasic

Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the business unit, site, organization, department, product and contact lists for
    ''' the newly chosen company. The company filter built first is reused by each later list. For a
    ''' blank company it is narrowed one level at a time, so the blocks must stay in this order.
    ''' </summary>
    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        ' With tracing set to "False", any error jumps to PageError and ends the handler quietly.
        ' Otherwise no handler is set and errors go up to ASP.NET.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If

        ' Without a login, the session is dropped and the user is sent to the login page with a
        ' timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim DS As Data.DataSet
        Dim MyRow As DataRow
        ' LoopCnt holds the list index of the item last added. Index 0 is the blank entry, so
        ' fetched rows start at index 1.
        Dim LoopCnt As Object = 0
        Dim Obj As Object
        Dim TempStr As String
        Dim Filter As String = ""
        Dim Prod As String = ""
        Dim ID As String

        ' Filter stays empty when no company item is selected.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                ' A blank company means records tied to no company, which are stored with
                ' CompanyID 0 or null.
                Filter = "(CompanyID = 0 or CompanyID is Null) "
            Else
                ' Quotes are doubled because the name is pasted into a SQL string literal, so
                ' O'Neil becomes O''Neil.
                Filter = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        '*** BUSINESS UNITS
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items.Item(0).Text = " "
        ' The blank entry carries value 0, the same ID the filters here treat as unassigned.
        BusinessUnit.Items.Item(0).Value = 0
        LoopCnt = 0
        ' A new late-bound BizClass.NET object is created for each query and released after it.
        Obj = CreateObject("BizClass.NET")
        DS = Obj.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", Filter, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If DS.Tables(0).Rows.Count >= 1 Then
            For Each MyRow In DS.Tables(0).Rows
                ' Rows with a null name are skipped without advancing LoopCnt, so the index stays
                ' in step with the list. For example, rows A (ID 5), null, B (ID 7) give the blank
                ' entry at 0, A with value 5 at 1, and B with value 7 at 2.
                If Not IsDBNull(MyRow("BusinessUnitName")) Then
                    LoopCnt += 1
                    BusinessUnit.Items.Add(MyRow("BusinessUnitName").ToString)
                    BusinessUnit.Items.Item(LoopCnt).Text = MyRow("BusinessUnitName").ToString
                    BusinessUnit.Items.Item(LoopCnt).Value = MyRow("BusinessUnitID").ToString
                End If
            Next
        End If
        DS.Dispose()
        Obj = Nothing

        'NO BUSINESS UNIT ASSIGNED
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                ' For a blank company, sites are also limited to those with no business unit. A
                ' named company keeps the plain company filter, so every site of that company is
                ' listed.
                Filter &= " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If

        '*** SITES
        SiteDropDownList.Items.Clear()
        SiteDropDownList.Items.Add(" ")
        SiteDropDownList.Items.Item(0).Text = " "
        SiteDropDownList.Items.Item(0).Value = 0
        LoopCnt = 0
        Obj = CreateObject("BizClass.NET")
        DS = Obj.EAGet("Site", "SiteID, SiteName", Filter, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If DS.Tables(0).Rows.Count > 0 Then
            For Each MyRow In DS.Tables(0).Rows
                If Not IsDBNull(MyRow("SiteName")) Then
                    LoopCnt += 1
                    SiteDropDownList.Items.Add(MyRow("SiteName").ToString)
                    SiteDropDownList.Items.Item(LoopCnt).Text = MyRow("SiteName").ToString
                    SiteDropDownList.Items.Item(LoopCnt).Value = MyRow("SiteID").ToString
                End If
            Next
        End If
        DS.Dispose()
        Obj = Nothing
        If SiteDropDownList.Items.Count < 1 Then
            SiteDropDownList.Items.Add(New WebControls.ListItem(" ", 0))
        End If

        'NO SITE ASSIGNED
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                ' Each blank-company step adds one more unassigned level. Departments are
                ' therefore filtered on company, business unit, site and organization all being 0
                ' or null.
                Filter &= " and (SiteID = 0 or SiteID is Null) "
            End If
        End If

        '*** ORGANIZATONS
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0
        LoopCnt = 0
        Obj = CreateObject("BizClass.NET")
        DS = Obj.EAGet("Organization", "OrganizationID, OrganizationName", Filter, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If DS.Tables(0).Rows.Count > 0 Then
            For Each MyRow In DS.Tables(0).Rows
                If Not IsDBNull(MyRow("OrganizationName")) Then
                    LoopCnt += 1
                    Organization.Items.Add(MyRow("OrganizationName").ToString)
                    Organization.Items.Item(LoopCnt).Text = MyRow("OrganizationName").ToString
                    Organization.Items.Item(LoopCnt).Value = MyRow("OrganizationID").ToString
                End If
            Next
        End If
        DS.Dispose()
        Obj = Nothing
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New WebControls.ListItem(" ", 0))
        End If

        'NO ORG ASSIGNED
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                Filter &= " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        '*** DEPARTMENTS
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "
        Department.Items.Item(0).Value = 0
        LoopCnt = 0
        Obj = CreateObject("BizClass.NET")
        DS = Obj.EAGet("Department", "DepartmentID, DepartmentName", Filter, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If DS.Tables(0).Rows.Count > 0 Then
            For Each MyRow In DS.Tables(0).Rows
                If Not IsDBNull(MyRow("DepartmentName")) Then
                    LoopCnt += 1
                    Department.Items.Add(MyRow("DepartmentName").ToString)
                    Department.Items.Item(LoopCnt).Text = MyRow("DepartmentName").ToString
                    Department.Items.Item(LoopCnt).Value = MyRow("DepartmentID").ToString
                End If
            Next
        End If
        DS.Dispose()
        Obj = Nothing


        '*** PRODUCT
        If Not IsNothing(Product.SelectedItem) Then
            ' The current product text is kept so it can be put back as the first item after the
            ' list is cleared.
            Prod = Product.SelectedItem.Text
        End If
        Product.Items.Clear()
        ' The kept product goes first and a blank entry second, ahead of the fetched products.
        Product.Items.Add(Prod)
        Product.Items.Add(" ")

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Obj = CreateObject("BizClass.NET")
            ' Products are fetched for the Incident module or no module. They must belong to this
            ' company, to no company, or to a group the logged-in agent is in. The Group by clause
            ' is appended to the filter text so each product comes back once.
            DS = Obj.EAGet("Categorizations", _
                           "Product", _
                           "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) " & _
                           "And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or " & _
                           "(Company is NULL or Company = '') or " & _
                           "(Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) " & _
                           "Group by Product", _
                           9999, _
                           "Product Asc", _
                           Session("LoginType"), _
                           Session("LoginID"), _
                           Session.SessionID)

            For Each MyRow In DS.Tables(0).Rows
                If Not IsDBNull(MyRow("Product")) Then
                    ' A row is skipped if it matches the previous row or the kept top item. For
                    ' example, with B kept and rows A, B, C, the list becomes B, blank, A, C.
                    If Prod <> MyRow("Product").ToString AndAlso Product.Items(0).Text <> MyRow("Product").ToString Then
                        Product.Items.Add(MyRow("Product").ToString)
                    End If
                    Prod = MyRow("Product").ToString
                End If
            Next
            DS.Dispose()
            Obj = Nothing
        End If

        'Contact on Update
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Not IsNothing(ContactID.SelectedItem) Then
                ' ID stays unassigned when the chosen contact is blank, so the top item gets no
                ' contact.
                If Trim(ContactID.SelectedItem.Text) <> "" Then ID = ContactID.SelectedItem.Text
            End If
            ContactID.Items.Clear()
            ContactID.Items.Add(ID)
            ContactID.Items.Add("")
            Obj = CreateObject("BizClass.NET")
            ' Contacts are matched on the company's name. The kept contact is skipped below, so it
            ' appears only at the top.
            DS = Obj.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each MyRow In DS.Tables(0).Rows
                If Not IsDBNull(MyRow("ContactID")) Then
                    If ID <> MyRow("ContactID").ToString Then
                        ContactID.Items.Add(MyRow("ContactID").ToString)
                    End If
                    Prod = MyRow("ContactID").ToString
                End If
            Next
            DS.Dispose()
            Obj = Nothing
        End If

        ' Focus moves to the business unit list, which is the next choice after company.
        SetFocus(BusinessUnit)
' Errors routed here end the handler. Lists rebuilt before the error keep their new items, and
' later lists keep their old ones.
PageError:
    End Sub

End Class
