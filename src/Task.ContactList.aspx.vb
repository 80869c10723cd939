Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports EA.FreeTextBox
Imports Microsoft.VisualBasic
Imports System
Imports System.Text.RegularExpressions
Imports System.Web.Mail
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Biz.SharedFunctions


Partial Class Task
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Fills the contact fields and rebuilds the cascading company, business unit, site,
    ''' organization, department, asset and product lists for the contact chosen in ContactID. Each
    ''' list is rebuilt from the one above it. The lower lists are filtered by what the list above
    ''' currently selects.
    ''' </summary>
    Private Sub ContactID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactID.SelectedIndexChanged
        ' When Tracing is "False", any runtime error jumps to PopulateError at the end of the
        ' method, so the handler stops quietly and leaves the lists partly rebuilt. Otherwise
        ' errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo PopulateError
        End If

        ' Response.Redirect ends the request, so nothing below runs once the session has lost its
        ' login.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim ProductValue As String
        Dim RecordSet As New ADODB.Recordset
        Dim InnerRecordSet As New ADODB.Recordset
        Dim ContactIDValue As String

        ' Single quotes are doubled before the ID is passed to getContact, so O'Neil becomes
        ' O''Neil inside a quoted literal.
        ContactIDValue = Replace(ContactID.SelectedItem.Value, "'", "''")
        Dim EAObj
        EAObj = CreateObject("EasyAccess.biz")

        RecordSet = EAObj.getContact(ContactIDValue, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no matching contact row, the method exits before touching any list, so every field
        ' and drop-down keeps its previous contents.
        If RecordSet.EOF = True Then
            RecordSet.Close()
            Exit Sub
        Else
            RecordSet.MoveFirst()
            If IsDBNull(RecordSet.Fields("FirstName").Value) = False Then FirstName.Text = RecordSet.Fields("FirstName").Value
            If IsDBNull(RecordSet.Fields("LastName").Value) = False Then LastName.Text = RecordSet.Fields("LastName").Value
            If IsDBNull(RecordSet.Fields("Phone").Value) = False Then Phone.Text = RecordSet.Fields("Phone").Value
            If IsDBNull(RecordSet.Fields("EMail").Value) = False Then EMail.Text = RecordSet.Fields("EMail").Value
            If IsDBNull(RecordSet.Fields("StreetAddress").Value) = False Then Address.Text = RecordSet.Fields("StreetAddress").Value
            If IsDBNull(RecordSet.Fields("City").Value) = False Then City.Text = RecordSet.Fields("City").Value
            ' The state is written into the text of the first existing item of State. No matching
            ' item is searched for or selected.
            If IsDBNull(RecordSet.Fields("StateProv").Value) = False Then State.Items(0).Text = RecordSet.Fields("StateProv").Value
            If IsDBNull(RecordSet.Fields("PCode").Value) = False Then Zip.Text = RecordSet.Fields("PCode").Value

            ' The product list is rebuilt here only when the contact has a company. It is rebuilt
            ' again for every found contact near the end of the method.
            If IsDBNull(RecordSet.Fields("CompanyName").Value) = False Then
                ' The currently selected product text is kept as the first item, followed by a
                ' blank item, so the user's choice survives the rebuild.
                If IsNothing(Product.SelectedItem) = False Then ProductValue = Product.SelectedItem.Text
                Product.Items.Clear()
                Product.Items.Add(ProductValue)
                Product.Items.Add(" ")
                Dim TempProd As String = ""
                If IsNothing(CompanyDropDownList.SelectedItem) = False Then
                    EAObj = CreateObject("EasyAccess.biz")
                    ' Products come from Categorizations for the Change module, or with no module,
                    ' whose company is the selected one, blank, or the name of a group the
                    ' logged-in agent belongs to.
                    InnerRecordSet = EAObj.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null)" & " And (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If InnerRecordSet.EOF = False Then InnerRecordSet.MoveFirst()

                    While InnerRecordSet.EOF = False
                        If IsDBNull(InnerRecordSet.Fields("Product").Value) = False Then
                            ' TempProd holds the previous non-null product, so only adjacent
                            ' repeats are dropped. Sorted rows "A", "A", "B" add A and B. A Null
                            ' row leaves TempProd unchanged.
                            If TempProd <> InnerRecordSet.Fields("Product").Value Then
                                Product.Items.Add(InnerRecordSet.Fields("Product").Value)
                            End If
                            TempProd = InnerRecordSet.Fields("Product").Value
                        End If
                        InnerRecordSet.MoveNext()
                    End While
                    InnerRecordSet.Close()
                    EAObj = Nothing
                End If


            End If
        End If

        ' Each level puts the contact's own value first, when it has one, then a blank item. The
        ' drop-down reports its first item as selected, so the next level down is filtered by the
        ' contact's value, or by blank if the contact has none.
        CompanyDropDownList.Items.Clear()
        If IsDBNull(RecordSet.Fields("CompanyName").Value) = False Then
            CompanyDropDownList.Items.Add(New ListItem(RecordSet.Fields("CompanyName").Value, RecordSet.Fields("CompanyName").Value))
        End If
        CompanyDropDownList.Items.Add(New ListItem("", ""))
        EAObj = CreateObject("EasyAccess.biz")
        ' The criteria "1=1" lists every company after the contact's company and the blank item.
        InnerRecordSet = EAObj.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If InnerRecordSet.EOF = False Then
            While InnerRecordSet.EOF = False
                CompanyDropDownList.Items.Add(New ListItem(InnerRecordSet.Fields("CompanyName").Value, InnerRecordSet.Fields("CompanyName").Value))
                InnerRecordSet.MoveNext()
            End While
        End If
        InnerRecordSet.Close()
        EAObj = Nothing


        BusinessUnit.Items.Clear()
        If IsDBNull(RecordSet.Fields("BusinessUnitName").Value) = False Then
            BusinessUnit.Items.Add(New ListItem(RecordSet.Fields("BusinessUnitName").Value, RecordSet.Fields("BusinessUnitName").Value))
        End If
        BusinessUnit.Items.Add(New ListItem("", ""))
        ' A non-blank company lists only that company's business units. The next block handles a
        ' blank company instead.
        If IsNothing(CompanyDropDownList.SelectedItem) = False AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then

            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("BusinessUnitName").Value) = False Then
                        BusinessUnit.Items.Add(New ListItem(InnerRecordSet.Fields("BusinessUnitName").Value, InnerRecordSet.Fields("BusinessUnitName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing

        End If
        ' A blank company lists only business units that have no company (CompanyID 0 or Null),
        ' not the units of every company.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("BusinessUnitName").Value) = False Then
                        BusinessUnit.Items.Add(New ListItem(InnerRecordSet.Fields("BusinessUnitName").Value, InnerRecordSet.Fields("BusinessUnitName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If
        TaskSite.Items.Clear()

        If IsDBNull(RecordSet.Fields("SiteName").Value) = False Then
            TaskSite.Items.Add(New ListItem(RecordSet.Fields("SiteName").Value, RecordSet.Fields("SiteName").Value))
        End If
        TaskSite.Items.Add(New ListItem("", ""))
        ' Sites are gathered from up to three queries, and the results are appended in this order.
        ' The first query adds sites of the selected business unit.
        If IsNothing(BusinessUnit.SelectedItem) = False AndAlso Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False

                    If IsDBNull(InnerRecordSet.Fields("SiteName").Value) = False And IsDBNull(InnerRecordSet.Fields("SiteName").Value) = False Then
                        TaskSite.Items.Add(New ListItem(InnerRecordSet.Fields("SiteName").Value, InnerRecordSet.Fields("SiteName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing

        End If
        ' The second query adds sites of the selected company that have no business unit. For
        ' company X and unit U, the list is the sites in U followed by X's sites without a unit.
        If IsNothing(CompanyDropDownList.SelectedItem) = False AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)" & "", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("SiteName").Value) = False Then
                        TaskSite.Items.Add(New ListItem(InnerRecordSet.Fields("SiteName").Value, InnerRecordSet.Fields("SiteName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If
        ' The third query adds unassigned sites, with no company and no business unit, only when
        ' both selections above are blank.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("SiteName").Value) = False Then
                        TaskSite.Items.Add(New ListItem(InnerRecordSet.Fields("SiteName").Value, InnerRecordSet.Fields("SiteName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If

        ' Organizations are listed for the selected site. When company, business unit and site are
        ' all blank, unassigned organizations are listed instead. A company with a blank site runs
        ' neither query, leaving only the contact's organization and the blank item.
        Organization.Items.Clear()
        If IsDBNull(RecordSet.Fields("OrganizationName").Value) = False Then
            Organization.Items.Add(New ListItem(RecordSet.Fields("OrganizationName").Value, RecordSet.Fields("OrganizationName").Value))
        End If
        Organization.Items.Add(New ListItem("", ""))
        If IsNothing(TaskSite.SelectedItem) = False AndAlso Trim(TaskSite.SelectedItem.Text) <> "" Then
            EAObj = CreateObject("EasyAccess.biz")

            InnerRecordSet = EAObj.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(TaskSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("OrganizationName").Value) = False Then
                        Organization.Items.Add(New ListItem(InnerRecordSet.Fields("OrganizationName").Value, InnerRecordSet.Fields("OrganizationName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(TaskSite.SelectedItem.Text) = "" Then
            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("OrganizationName").Value) = False Then
                        Organization.Items.Add(New ListItem(InnerRecordSet.Fields("OrganizationName").Value, InnerRecordSet.Fields("OrganizationName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If

        ' Departments follow the same pattern: those of the selected organization, or unassigned
        ' departments only when all four levels above are blank.
        Department.Items.Clear()
        If IsDBNull(RecordSet.Fields("DepartmentName").Value) = False Then
            Department.Items.Add(New ListItem(RecordSet.Fields("DepartmentName").Value, RecordSet.Fields("DepartmentName").Value))
        End If
        Department.Items.Add(New ListItem("", ""))
        If IsNothing(Organization.SelectedItem) = False AndAlso Trim(Organization.SelectedItem.Text) <> "" Then
            EAObj = CreateObject("EasyAccess.biz")

            InnerRecordSet = EAObj.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("DepartmentName").Value) = False Then
                        Department.Items.Add(New ListItem(InnerRecordSet.Fields("DepartmentName").Value, InnerRecordSet.Fields("DepartmentName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(TaskSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
            EAObj = CreateObject("EasyAccess.biz")
            InnerRecordSet = EAObj.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If InnerRecordSet.EOF = False Then
                While InnerRecordSet.EOF = False
                    If IsDBNull(InnerRecordSet.Fields("DepartmentName").Value) = False Then
                        Department.Items.Add(New ListItem(InnerRecordSet.Fields("DepartmentName").Value, InnerRecordSet.Fields("DepartmentName").Value))
                    End If
                    InnerRecordSet.MoveNext()
                End While
            End If
            InnerRecordSet.Close()
            EAObj = Nothing
        End If

        ' The contact recordset is closed here, after every level has read its name field. The
        ' variable is then reused for the asset query.
        RecordSet.Close()
        EAObj = Nothing


        ' The blank first item lets "no asset" stay selectable.
        AssetDropDownList.Items.Clear()
        AssetDropDownList.Items.Add(" ")
        EAObj = CreateObject("EasyAccess.biz")
        ' Assets are matched on Owner equal to the contact's ID value, with the quotes doubled.
        ' Only rows with AssetID above 0 are included.
        RecordSet = EAObj.getContactAssetList("AssetID > 0 and Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RecordSet.EOF = False Then RecordSet.MoveFirst()
        While RecordSet.EOF = False
            If IsDBNull(RecordSet.Fields("Asset").Value) = False Then AssetDropDownList.Items.Add(RecordSet.Fields("Asset").Value)
            RecordSet.MoveNext()
        End While
        RecordSet.Close()
        EAObj = Nothing

        ' After any earlier rebuild, the selected product is still the kept first item, so the
        ' same text is carried into this second rebuild. This rebuild runs whether or not the
        ' contact has a company.
        If IsNothing(Product.SelectedItem) = False Then ProductValue = Product.SelectedItem.Text
        Product.Items.Clear()
        Product.Items.Add(ProductValue)
        Product.Items.Add(" ")
        Dim TempProduct As String = ""
        ' The query and the adjacent-duplicate filter are the same as in the earlier product
        ' rebuild. They are applied to the company now selected in CompanyDropDownList.
        If IsNothing(CompanyDropDownList.SelectedItem) = False Then
            EAObj = CreateObject("EasyAccess.biz")
            RecordSet = EAObj.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) and (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RecordSet.EOF = False Then RecordSet.MoveFirst()

            While RecordSet.EOF = False
                If IsDBNull(RecordSet.Fields("Product").Value) = False Then
                    If TempProduct <> RecordSet.Fields("Product").Value Then
                        Product.Items.Add(RecordSet.Fields("Product").Value)
                    End If
                    TempProduct = RecordSet.Fields("Product").Value
                End If

                RecordSet.MoveNext()
            End While

            RecordSet.Close()
            EAObj = Nothing
        End If
        ' Focus moves to Summary only when every step above succeeded. An error jumps past this
        ' line.
        SetFocus(Summary)
' Falling through to this label also ends a successful run, because the label only marks the end
' of the method.
PopulateError:
    End Sub


End Class
