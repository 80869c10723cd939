Imports System
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Xml.Xsl
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.CompareMethod

Partial Public Class Requisition
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the requisition form from the contact chosen in ContactID. The contact's row supplies
    ''' the name, phone, address, SLA and state fields. Each location list from company down to
    ''' department is then rebuilt with the contact's own value first, then a blank item, then the
    ''' rows a lookup returns. Every lookup creates a BizClass.NET object and calls EAGet with a
    ''' filter string, a row limit, a sort and the login and session IDs. Each list's lookup filters
    ''' on the item selected in the list above it, so company must be rebuilt before business unit,
    ''' business unit before site, site before organization, and organization before department.
    ''' Last, the asset list is filled with the contact's assets and the product list is reloaded
    ''' for the selected company.
    ''' </summary>
    Private Sub ContactID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactID.SelectedIndexChanged
        ' With Tracing "False", a runtime error jumps to L0 and the handler ends silently, leaving
        ' every list refilled up to that point as it is; otherwise the error propagates to the
        ' caller.
        If Session("Tracing") = "False" Then 'turn off error bubbling when tracing is off.
            On Error GoTo L0
        Else
            'leave it on when tracing is TRUE so that the error handling routine can attempt to handle it.
        End If

        ' The session check runs before any lookup, so an expired session sends the user to the
        ' login page flagged as a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim dsUserList, dsLookup As DataSet
        Dim drUser, drSite As DataRow
        Dim ContactID1 As String
        Dim bizObject, objLookup As Object
        Dim group As String

        ' Single quotes in the value are doubled so it fits inside the SQL literal below; for
        ' example O'Neil becomes O''Neil.
        ContactID1 = Replace(ContactID.SelectedItem.Value, "'", "''")

        bizObject = CreateObject("BizClass.NET")
        ' The row limit of 1 reads at most the one contact with this ID, and "*" brings back every
        ' column that the field copies below use.
        dsUserList = bizObject.EAGet("Contact", "*", "ContactID = '" & ContactID1 & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        'Read datarow.
        'Get user returns one row or no rows..
        If dsUserList.Tables(0).Rows.Count >= 1 Then
            ' Only the first row is used; with no match the handler releases the data set and
            ' returns, leaving every field and list unchanged.
            drUser = dsUserList.Tables(0).Rows(0)
        Else
            dsUserList.Dispose()
            bizObject = Nothing
            Exit Sub
        End If

        'Set Template Info for Controls
        If Not (IsDBNull(drUser("FirstName").ToString)) Then
            ' The text boxes are overwritten with the contact's values, replacing anything typed
            ' before the contact was chosen.
            FirstName.Text = drUser("FirstName").ToString
        End If

        If Not (IsDBNull(drUser("LastName").ToString)) Then
            LastName.Text = drUser("LastName").ToString
        End If

        If Not (IsDBNull(drUser("Phone").ToString)) Then
            Phone.Text = drUser("Phone").ToString
        End If

        If Not (IsDBNull(drUser("EMail").ToString)) Then
            EMail.Text = drUser("EMail").ToString
        End If

        ' The SLA list is not reloaded; its first item's text is overwritten with the contact's
        ' SLA name, so that item must already exist.
        If Not (IsDBNull(drUser("SLAName").ToString)) Then
            SLA.Items(0).Text = drUser("SLAName").ToString
        End If

        If Not (IsDBNull(drUser("StreetAddress").ToString)) Then
            Address.Text = drUser("StreetAddress").ToString
        End If
        If Not (IsDBNull(drUser("City").ToString)) Then
            City.Text = drUser("City").ToString
        End If
        ' State's first item takes the contact's state as both its text and its value and is
        ' selected, so a post-back carries the contact's state.
        If Not (IsDBNull(drUser("StateProv").ToString)) Then
            State.Items(0).Text = drUser("StateProv").ToString
            State.Items(0).Value = drUser("StateProv").ToString
            State.SelectedIndex = 0
        End If
        If Not (IsDBNull(drUser("PCode").ToString)) Then
            Zip.Text = drUser("PCode").ToString
        End If

        If Not (IsDBNull(drUser("CompanyName").ToString)) Then
            If Not IsNothing(Product.SelectedItem) Then
                group = Product.SelectedItem.Text
            End If
        End If

        ' The company list is rebuilt in this order: the contact's company (when not null), a
        ' blank item, then every company name sorted by name. The contact's company can therefore
        ' appear twice.
        CompanyDropDownList.Items.Clear()

        'BindData to DropDown Controls
        'Company ComboBox
        If Not (IsDBNull(drUser("CompanyName"))) Then
            CompanyDropDownList.Items.Add(New ListItem(drUser("CompanyName").ToString, drUser("CompanyName").ToString))
        End If

        'Companyname is optional if there are more than one.

        'Company ComboBox
        CompanyDropDownList.Items.Add(New ListItem("", ""))

        objLookup = CreateObject("BizClass.NET")
        ' The filter "1=1" matches every row, and up to 99999 company names are read.
        dsLookup = objLookup.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If dsLookup.Tables(0).Rows.Count > 0 Then
            For Each drSite In dsLookup.Tables(0).Rows
                'CompanyDropDownList
                CompanyDropDownList.Items.Add(New ListItem(drSite("CompanyName").ToString, drSite("CompanyName").ToString))
            Next
        End If
        dsLookup.Dispose()
        objLookup = Nothing

        ' The business-unit list starts the same way, with the contact's unit and then a blank
        ' item; which units are appended depends on the company item now selected.
        BusinessUnit.Items.Clear()

        'BusinessUnit ComboBox
        If Not (IsDBNull(drUser("BusinessUnitName"))) Then
            BusinessUnit.Items.Add(New ListItem(drUser("BusinessUnitName").ToString, drUser("BusinessUnitName").ToString))
        End If

        BusinessUnit.Items.Add(New ListItem("", ""))

        '
        'If IsNothing OR a blank record is selected Then
        '  the drop down list is not company specific which means dont filter datalist by company name.
        '  else filter datalist by Company Name.
        '

        'Filter company name if any. Not nothing AND not blank.
        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            objLookup = CreateObject("BizClass.NET")
            ' A named company adds its business units, matched by company name after trimming and
            ' quote doubling.
            dsLookup = objLookup.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    'BusinessUnit ComboBox
                    If Not (IsDBNull(drSite("BusinessUnitName"))) Then
                        BusinessUnit.Items.Add(New ListItem(drSite("BusinessUnitName").ToString, drSite("BusinessUnitName").ToString))
                    End If

                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        'Filter company name that is blank.
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            ' A blank company instead adds the business units that belong to no company, meaning
            ' CompanyID 0 or null.
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    'BusinessUnit ComboBox
                    If Not (IsDBNull(drSite("BusinessUnitName"))) Then
                        BusinessUnit.Items.Add(New ListItem(drSite("BusinessUnitName").ToString, drSite("BusinessUnitName").ToString))
                    End If

                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        ' Sites can come from two lookups whose results add to each other: one by the selected
        ' business unit's name, and one by the selected company for sites with no business unit.
        ' For example, company Acme with unit East gives the sites of East plus Acme's sites that
        ' have no unit.
        SiteDropDownList.Items.Clear()

        'SiteDropDownList
        If Not (IsDBNull(drUser("SiteName"))) Then
            SiteDropDownList.Items.Add(New ListItem(drUser("SiteName").ToString, drUser("SiteName").ToString))
        End If

        SiteDropDownList.Items.Add(New ListItem("", ""))

        If Not IsNothing(BusinessUnit.SelectedItem) AndAlso Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'SiteDropDownList
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("SiteName"))) And Not (IsDBNull(drSite("SiteName"))) Then
                        SiteDropDownList.Items.Add(New ListItem(drSite("SiteName").ToString, drSite("SiteName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            'SiteDropDownList
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(CompanyDropDownList.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("SiteName"))) Then
                        SiteDropDownList.Items.Add(New ListItem(drSite("SiteName").ToString, drSite("SiteName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
            'SiteDropDownList
            objLookup = CreateObject("BizClass.NET")
            ' Sites with no company and no unit are added only when both company and business unit
            ' are blank.
            dsLookup = objLookup.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("SiteName"))) Then
                        SiteDropDownList.Items.Add(New ListItem(drSite("SiteName").ToString, drSite("SiteName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        ' Organizations come from the selected site's name, or, when company, unit and site are
        ' all blank, from organizations linked to none of them. A blank site under a named company
        ' adds nothing beyond the contact's own value and the blank item.
        Organization.Items.Clear()
        If Not (IsDBNull(drUser("OrganizationName"))) Then
            Organization.Items.Add(New ListItem(drUser("OrganizationName").ToString, drUser("OrganizationName").ToString))
        End If

        Organization.Items.Add(New ListItem("", ""))


        If Not IsNothing(SiteDropDownList.SelectedItem) AndAlso Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(SiteDropDownList.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("OrganizationName"))) Then
                        Organization.Items.Add(New ListItem(drSite("OrganizationName").ToString, drSite("OrganizationName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDownList.SelectedItem.Text) = "" Then
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("OrganizationName"))) Then
                        Organization.Items.Add(New ListItem(drSite("OrganizationName").ToString, drSite("OrganizationName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        ' Departments follow the same pattern one level down: they are matched by the selected
        ' organization's name, or, when company, unit, site and organization are all blank, taken
        ' from departments linked to none of them.
        Department.Items.Clear()

        If Not (IsDBNull(drUser("DepartmentName"))) Then
            Department.Items.Add(New ListItem(drUser("DepartmentName").ToString, drUser("DepartmentName").ToString))
        End If

        Department.Items.Add(New ListItem("", ""))

        If Not IsNothing(Organization.SelectedItem) AndAlso Trim(Organization.SelectedItem.Text) <> "" Then
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("DepartmentName"))) Then
                        Department.Items.Add(New ListItem(drSite("DepartmentName").ToString, drSite("DepartmentName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDownList.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
            objLookup = CreateObject("BizClass.NET")
            dsLookup = objLookup.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsLookup.Tables(0).Rows.Count > 0 Then
                For Each drSite In dsLookup.Tables(0).Rows
                    If Not (IsDBNull(drSite("DepartmentName"))) Then
                        Department.Items.Add(New ListItem(drSite("DepartmentName").ToString, drSite("DepartmentName").ToString))
                    End If
                Next
            End If
            dsLookup.Dispose()
            objLookup = Nothing
        End If

        ' The contact data set is released here because dsUserList and bizObject are reused for
        ' the asset lookup.
        dsUserList.Dispose()
        bizObject = Nothing


        ' The asset list is rebuilt with a " " item first, then the non-null names of assets owned
        ' by this contact with AssetID above 0, sorted by name.
        AssetDropDownList.Items.Clear()
        AssetDropDownList.Items.Add(" ")
        bizObject = CreateObject("BizClass.NET")
        'Put all assets for the contactid
        dsUserList = bizObject.EAGet("Asset", "Asset", "AssetID > 0 and Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 99999, "Asset Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each drUser In dsUserList.Tables(0).Rows
            If Not (IsDBNull(drUser("Asset"))) Then
                AssetDropDownList.Items.Add(drUser("Asset").ToString)
            End If
        Next
        dsUserList.Dispose()
        bizObject = Nothing

        ' The product list keeps the previously selected text as its first item, ahead of a " "
        ' item, so an earlier choice stays even if the lookup no longer returns it.
        If Not IsNothing(CompanyDropDownList.SelectedItem) AndAlso Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Dim productid As String = ""
            Dim productGroup As String
            If Not IsNothing(Product.SelectedItem) Then
                productGroup = Product.SelectedItem.Text
            End If
            Product.Items.Clear()
            Product.Items.Add(productGroup)
            Product.Items.Add(" ")
            'ShowPrefix Bug# 1-2244128211 When selecting Incident Product, select Prefix that Belongs to Company of Contact, Globals/Prefixes of All or Agent.
            productid = ""
            objLookup = CreateObject("BizClass.NET")
            ' Products are those for the Requisition module or no module, and for the selected
            ' company, no company, or a company named after a group the login belongs to. "Group
            ' by Product" is appended to the filter so each product comes back once.
            dsUserList = objLookup.EAGet("Categorizations", "Product", "(EAModule = '" & "Requisition" & "' or EAModule = '" & "" & "' or EAModule is Null) And (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))" & " Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' productid holds the last product added, so a product equal to the one just before it
            ' is skipped; with the "Product Asc" sort this drops every repeat.
            For Each drUser In dsUserList.Tables(0).Rows

                If Not (IsDBNull(drUser("Product"))) Then
                    If productid <> drUser("Product").ToString Then
                        Product.Items.Add(drUser("Product").ToString)
                    End If
                    productid = drUser("Product").ToString
                End If
            Next
            dsUserList.Dispose()
            objLookup = Nothing
        End If

        ' Focus moves to the Summary box once every list has been refilled.
        SetFocus(Summary)
L0:
    End Sub

End Class
