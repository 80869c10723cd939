Imports System
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports ADODB
Partial Public Class Problem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the form from the chosen contact and rebuilds each dependent list around that contact.
    ''' The record from getContact sets the name, phone, e-mail, address and state fields. Each
    ''' level (company, business unit, site, organization, department) is then cleared, given the
    ''' contact's own value and a blank entry, and filled from EAGet. A DropDownList with no
    ''' selected item reports its first item as selected, so each level's lookup is driven by the
    ''' contact's value for the level above, or by the blank when that value is Null. The contact's
    ''' assets and the product list are then reloaded, and focus moves to the summary box.
    ''' </summary>
    Private Sub ContactID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactID.SelectedIndexChanged
        ' Errors jump to ErrorTrap, which records them with TimeTrace, only when tracing is off.
        ' With tracing on, an error is raised to the caller, and the lists may be left partly
        ' rebuilt.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        Dim strProductSelectedItemText As String
        Dim oBusObj As Object
        Dim oRs As New Recordset
        Dim oRs2 As New Recordset
        Dim strContactID As String

        ' Response.Redirect with only a URL ends the request, so nothing below runs for an expired
        ' session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        '----------------------------------------------------------------------------------------------------------
        'Retrieve Contact
        strContactID = Replace(ContactID.SelectedItem.Value, "'", "''")
        oBusObj = CreateObject("EasyAccess.biz")
        ' The selected item's value is the contact ID, with single quotes doubled before it is
        ' passed to getContact.
        oRs = oBusObj.getContact(strContactID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' When no contact is found, every field and list keeps its current contents and the
        ' handler ends without setting focus.
        If oRs.EOF Then
            oRs.Close()
            Exit Sub
        End If
        oRs.MoveFirst()

        ' Only non-Null columns are copied, so a Null column leaves whatever the text box already
        ' held, which may be from a contact chosen earlier.
        If Not IsDBNull(oRs.Fields("FirstName").Value) Then FirstName.Text = oRs.Fields("FirstName").Value
        If Not IsDBNull(oRs.Fields("LastName").Value) Then LastName.Text = oRs.Fields("LastName").Value
        If Not IsDBNull(oRs.Fields("Phone").Value) Then Phone.Text = oRs.Fields("Phone").Value
        If Not IsDBNull(oRs.Fields("EMail").Value) Then EMail.Text = oRs.Fields("EMail").Value
        If Not IsDBNull(oRs.Fields("StreetAddress").Value) Then Address.Text = oRs.Fields("StreetAddress").Value
        If Not IsDBNull(oRs.Fields("City").Value) Then City.Text = oRs.Fields("City").Value
        ' The state is shown by overwriting the text and value of the first State item and
        ' selecting it. The list must therefore already hold at least one item, and the entry that
        ' was first is replaced rather than kept.
        If Not IsDBNull(oRs.Fields("StateProv").Value) Then
            State.Items(0).Text = oRs.Fields("StateProv").Value
            State.Items(0).Value = oRs.Fields("StateProv").Value
            State.SelectedIndex = 0
        End If
        If Not IsDBNull(oRs.Fields("PCode").Value) Then Zip.Text = oRs.Fields("PCode").Value
        ' This is always true here, because an empty result already ended the handler.
        If Not oRs.EOF Then
            ' The product text is saved before any list changes, so the product list can be
            ' rebuilt later with this choice on top.
            If Not IsNothing(Product.SelectedItem) Then strProductSelectedItemText = Product.SelectedItem.Text
            ' The cleared list has no selection, so its first item becomes the selected one. That
            ' is the contact's company, or the blank entry when the company is Null, and it
            ' decides which lookups run below. Example: with a Null company the selection is
            ' blank, so business units with no company are listed.
            CompanyDropDownList.Items.Clear()
            If Not IsDBNull(oRs.Fields("CompanyName").Value) Then
                CompanyDropDownList.Items.Add(New ListItem(oRs.Fields("CompanyName").Value, oRs.Fields("CompanyName").Value))
            End If
            CompanyDropDownList.Items.Add(New ListItem("", ""))
            oBusObj = CreateObject("EasyAccess.biz")
            ' The criteria 1=1 matches every row, so all companies follow the blank entry.
            oRs2 = oBusObj.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs2.EOF Then
                Do While Not oRs2.EOF
                    CompanyDropDownList.Items.Add(New ListItem(oRs2.Fields("CompanyName").Value, oRs2.Fields("CompanyName").Value))
                    oRs2.MoveNext()
                Loop
            End If
            oRs2.Close()
            oBusObj = Nothing



            ' Items here carry the name as both text and value, unlike the ID values stored by the
            ' company handler. The lookups below filter on names such as CompanyName and
            ' BusinessUnitName.
            BusinessUnit.Items.Clear()
            If Not IsDBNull(oRs.Fields("BusinessUnitName").Value) Then
                BusinessUnit.Items.Add(New ListItem(oRs.Fields("BusinessUnitName").Value, oRs.Fields("BusinessUnitName").Value))
            End If
            BusinessUnit.Items.Add(New ListItem("", ""))
            ' A non-blank company lists its business units by company name, and the next block
            ' covers a blank company. Exactly one of the two runs.
            If (Not IsNothing(CompanyDropDownList.SelectedItem)) AndAlso (Trim(CompanyDropDownList.SelectedItem.Text) <> "") Then

                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace((Trim(CompanyDropDownList.SelectedItem.Text)), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(oRs2.Fields("BusinessUnitName").Value, oRs2.Fields("BusinessUnitName").Value))
                        End If
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If

            ' SelectedItem cannot be Nothing here, since the company list was given a blank entry.
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("BusinessUnitName").Value) Then
                            BusinessUnit.Items.Add(New ListItem(oRs2.Fields("BusinessUnitName").Value, oRs2.Fields("BusinessUnitName").Value))
                        End If
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If


            SiteDropDown.Items.Clear()
            If Not IsDBNull(oRs.Fields("SiteName").Value) Then
                SiteDropDown.Items.Add(New ListItem(oRs.Fields("SiteName").Value, oRs.Fields("SiteName").Value))
            End If
            SiteDropDown.Items.Add(New ListItem("", ""))
            ' Sites under the selected business unit's name are listed first. Example: a contact
            ' with a company but a Null business unit has a blank selection, so this lookup is
            ' skipped. The next one then lists that company's sites that have no business unit.
            If (Not IsNothing(BusinessUnit.SelectedItem)) AndAlso (Trim(BusinessUnit.SelectedItem.Text) <> "") Then

                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace((Trim(BusinessUnit.SelectedItem.Text)), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("SiteName").Value) And Not IsDBNull(oRs2.Fields("SiteName").Value) Then
                            SiteDropDown.Items.Add(New ListItem(oRs2.Fields("SiteName").Value, oRs2.Fields("SiteName").Value))
                        End If
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If


            If (Not IsNothing(CompanyDropDownList.SelectedItem)) AndAlso (Trim(CompanyDropDownList.SelectedItem.Text) <> "") Then
                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Site", "SiteName", "(CompanyName = '" & Replace((Trim(CompanyDropDownList.SelectedItem.Text)), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(oRs2.Fields("SiteName").Value, oRs2.Fields("SiteName").Value))
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If


            ' And evaluates both sides. Neither SelectedItem can be Nothing, because each list
            ' received a blank entry.
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("SiteName").Value) Then SiteDropDown.Items.Add(New ListItem(oRs2.Fields("SiteName").Value, oRs2.Fields("SiteName").Value))
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If

            Organization.Items.Clear()
            If Not IsDBNull(oRs.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(oRs.Fields("OrganizationName").Value, oRs.Fields("OrganizationName").Value))
            Organization.Items.Add(New ListItem("", ""))
            ' Organizations are listed for the selected site's name. When company, business unit
            ' and site are all blank, the next block lists organizations with none of them. A
            ' contact with a company but no site therefore gets only its own organization and the
            ' blank entry.
            If (Not IsNothing(SiteDropDown.SelectedItem)) AndAlso (Trim(SiteDropDown.SelectedItem.Text) <> "") Then

                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace((Trim(SiteDropDown.SelectedItem.Text)), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(oRs2.Fields("OrganizationName").Value, oRs2.Fields("OrganizationName").Value))
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If

            If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" Then
                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("OrganizationName").Value) Then Organization.Items.Add(New ListItem(oRs2.Fields("OrganizationName").Value, oRs2.Fields("OrganizationName").Value))
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If


            Department.Items.Clear()
            If Not IsDBNull(oRs.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(oRs.Fields("DepartmentName").Value, oRs.Fields("DepartmentName").Value))
            Department.Items.Add(New ListItem("", ""))
            ' Departments follow the same rule one level down. They are listed by the selected
            ' organization's name, or, when all four levels above are blank, the departments with
            ' no company, unit, site or organization are listed.
            If (Not IsNothing(Organization.SelectedItem)) AndAlso (Trim(Organization.SelectedItem.Text) <> "") Then

                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace((Trim(Organization.SelectedItem.Text)), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(oRs2.Fields("DepartmentName").Value, oRs2.Fields("DepartmentName").Value))
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If

            If Trim(CompanyDropDownList.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(SiteDropDown.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    Do While Not oRs2.EOF
                        If Not IsDBNull(oRs2.Fields("DepartmentName").Value) Then Department.Items.Add(New ListItem(oRs2.Fields("DepartmentName").Value, oRs2.Fields("DepartmentName").Value))
                        oRs2.MoveNext()
                    Loop
                End If
                oRs2.Close()
                oBusObj = Nothing
            End If


            ' The contact recordset stays open until here because each level above reads the
            ' contact's own name from it. oRs is then reused for the asset list.
            oRs.Close()
            oBusObj = Nothing

            AssetDropDownList.Items.Clear()
            AssetDropDownList.Items.Add(" ")
            oBusObj = CreateObject("EasyAccess.biz")
            ' Only assets whose Owner equals the selected contact ID and whose AssetID is above 0
            ' are listed. Their items carry text only.
            oRs = oBusObj.getContactAssetList("AssetID > 0 and Owner = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()
            End If
            While Not oRs.EOF
                If Not IsDBNull(oRs.Fields("Asset").Value) Then
                    AssetDropDownList.Items.Add(oRs.Fields("Asset").Value)
                End If
                oRs.MoveNext()
            End While
            oRs.Close()
            oBusObj = Nothing


            ' The company list always has a selected item here, so the products are always
            ' reloaded.
            If Not IsNothing(CompanyDropDownList.SelectedItem) Then
                Dim strProductName As String

                strProductName = ""
                ' This gives the same text saved earlier, since the product list has not changed
                ' in between.
                If Not IsNothing(Product.SelectedItem) Then strProductSelectedItemText = Product.SelectedItem.Text
                'Clear Product CategoryDropDownList

                Product.Items.Clear()
                ' The earlier product choice goes first, then a blank entry. Then come products
                ' for the Incident module or no module, and for this company, no company, or a
                ' group the logged-in agent belongs to.
                Product.Items.Add(strProductSelectedItemText)
                Product.Items.Add(" ")

                'Populate Product CategoryDropDownList
                strProductName = ""
                oBusObj = CreateObject("EasyAccess.biz")
                oRs2 = oBusObj.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) And (Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not oRs2.EOF Then
                    oRs2.MoveFirst()
                End If
                While Not oRs2.EOF

                    If Not IsDBNull(oRs2.Fields("Product").Value) Then
                        ' Rows are sorted by Product, so repeats sit together and only the first
                        ' of each run is added. strProductName holds the last product seen.
                        If strProductName <> oRs2.Fields("Product").Value Then
                            Product.Items.Add(oRs2.Fields("Product").Value)
                        End If
                        strProductName = oRs2.Fields("Product").Value
                    End If
                    oRs2.MoveNext()
                End While
                oRs2.Close()
                oBusObj = Nothing
            End If

            '--------------------------------------------------------------------------------------------
        End If
        SetFocus(Summary)

        ' Exit Sub keeps the normal path from reaching the trace call below.
        Exit Sub
ErrorTrap:
        ' The error text is logged with the handler's name appended, and the handler ends with no
        ' focus change.
        TimeTrace(Err.Description & "; ContactID_SelectedIndexChanged")
    End Sub

End Class
