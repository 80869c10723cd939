' Rebuilds the cascading location drop-downs on the asset page when a different person is picked
' in the AssignedTo list. The handler reads the chosen contact's record, then refills Company,
' BusinessUnit, AssetSite, Organization and Department in that order, because each level's options
' are filtered by the text of the level above. Every list starts with the contact's own value,
' then a blank entry, then the filtered options. When every level above is blank, the list also
' gets rows that belong to no parent.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports System.Math

Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub AssignedTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignedTo.SelectedIndexChanged

        ' When tracing is off, any runtime error jumps to NextStep and the handler ends quietly
        ' with the lists as far as they got. When tracing is on, errors are raised to the page
        ' instead.
        If Session("Tracing") = "False" Then
            On Error GoTo NextStep
        End If

        If Session("LoggedIn") Is Nothing Then    'Session Variable Can Disappear And Cause Subsequent Logic To Error Out, Kick Out If Missing
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Five drop-downs are refilled from two recordsets. rs holds the single contact row and
        ' stays open until the end. rs2 is reused, and closed after each lookup, for the option
        ' lists.
        Dim strSelectedAssignedTo As String
        Dim objBiz As Object
        Dim rs As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        ' Single quotes are doubled because the value is concatenated into a quoted criteria
        ' string. For example, O'Neil becomes O''Neil. The same escaping is applied before every
        ' later criteria string built from a selected item.
        strSelectedAssignedTo = Replace(AssignedTo.SelectedItem.Value, "'", "''")
        objBiz = CreateObject("EasyAccess.biz")
        ' Only the first contact row is read, even if more match the criteria, since the record is
        ' moved to first and never advanced. If no contact matches, no list is touched.
        rs = objBiz.EAGet("Contact", "*", "ContactID = '" & strSelectedAssignedTo & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF = False Then
            rs.MoveFirst()
            Company.Items.Clear()
            ' The contact's current company goes in first so it becomes the list's first item,
            ' which the drop-down treats as selected. The filters further down rely on this. If
            ' the contact has no company, the blank entry added next comes first instead.
            If IsDBNull(rs.Fields("CompanyName").Value) = False Then
                Company.Items.Add(New ListItem(rs.Fields("CompanyName").Value, rs.Fields("CompanyName").Value))
            End If
            ' The blank entry is always added, so every list has at least one item from here on.
            ' This is what lets the later checks read SelectedItem.Text without testing for
            ' Nothing.
            Company.Items.Add(New ListItem("", ""))
            Dim objSecurity As Object
            objSecurity = CreateObject("EasyAccess.biz")
            ' All companies are listed, with no filter.
            rs2 = objSecurity.EAGet("Company", "CompanyName", "1=1", 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs2.EOF = False Then
                Do
                    Company.Items.Add(New ListItem(rs2.Fields("CompanyName").Value, rs2.Fields("CompanyName").Value))
                    rs2.MoveNext()
                Loop Until rs2.EOF = True
            End If
            rs2.Close()
            objSecurity = Nothing
            BusinessUnit.Items.Clear()
            If IsDBNull(rs.Fields("BusinessUnitName").Value) = False Then
                BusinessUnit.Items.Add(New ListItem(rs.Fields("BusinessUnitName").Value, rs.Fields("BusinessUnitName").Value))
            End If
            BusinessUnit.Items.Add(New ListItem("", ""))
            ' Business units are filtered by the company now selected, which is the contact's
            ' company whenever the contact has one.
            If IsNothing(Company.SelectedItem) = False Then
                If Trim(Company.SelectedItem.Text) <> "" Then
                    objSecurity = CreateObject("EasyAccess.biz")
                    rs2 = objSecurity.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rs2.EOF = False Then
                        Do
                            If IsDBNull(rs2.Fields("BusinessUnitName").Value) = False Then
                                BusinessUnit.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitName").Value))
                            End If
                            rs2.MoveNext()
                        Loop Until rs2.EOF = True
                    End If
                    rs2.Close()
                    objSecurity = Nothing
                End If
            End If
            ' When the contact has no company, the blank item is selected, and the list offers
            ' only business units that are tied to no company.
            If Trim(Company.SelectedItem.Text) = "" Then
                objSecurity = CreateObject("EasyAccess.biz")
                rs2 = objSecurity.EAGet("BusinessUnit", "BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 99999, "BusinessUnitName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs2.EOF = False Then
                    Do
                        If IsDBNull(rs2.Fields("BusinessUnitName").Value) = False Then
                            BusinessUnit.Items.Add(New ListItem(rs2.Fields("BusinessUnitName").Value, rs2.Fields("BusinessUnitName").Value))
                        End If
                        rs2.MoveNext()
                    Loop Until rs2.EOF = True
                End If
                rs2.Close()
                objSecurity = Nothing
            End If

            AssetSite.Items.Clear()
            If IsDBNull(rs.Fields("SiteName").Value) = False Then
                AssetSite.Items.Add(New ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteName").Value))
            End If
            AssetSite.Items.Add(New ListItem("", ""))
            ' Sites owned by the selected business unit are added here. A contact with company A
            ' and no business unit gets no rows here, because the blank unit is selected. That
            ' contact still receives company A's sites that have no unit, from the block that
            ' follows.
            If IsNothing(BusinessUnit.SelectedItem) = False Then
                If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                    objSecurity = CreateObject("EasyAccess.biz")
                    rs2 = objSecurity.EAGet("Site", "SiteName", "BusinessUnitName = '" & Replace(Trim(BusinessUnit.SelectedItem.Text), "'", "''") & "'", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rs2.EOF = False Then
                        Do
                            If IsDBNull(rs2.Fields("SiteName").Value) = False And IsDBNull(rs2.Fields("SiteName").Value) = False Then
                                AssetSite.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                            End If
                            rs2.MoveNext()
                        Loop Until rs2.EOF = True
                    End If
                    rs2.Close()
                    objSecurity = Nothing
                End If
            End If
            ' When a company is selected, sites that belong to it but to no business unit are
            ' added. This runs whether or not a unit is also selected, so both sets can appear
            ' together.
            If IsNothing(Company.SelectedItem) = False Then
                If Trim(Company.SelectedItem.Text) <> "" Then
                    objSecurity = CreateObject("EasyAccess.biz")
                    rs2 = objSecurity.EAGet("Site", "SiteName", "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rs2.EOF = False Then
                        Do
                            If IsDBNull(rs2.Fields("SiteName").Value) = False Then
                                AssetSite.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                            End If
                            rs2.MoveNext()
                        Loop Until rs2.EOF = True
                    End If
                    rs2.Close()
                    objSecurity = Nothing
                End If
            End If
            ' Sites with neither a company nor a business unit are offered only when both levels
            ' above are blank. A blank company with a selected unit does not reach this branch.
            If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" Then
                objSecurity = CreateObject("EasyAccess.biz")
                rs2 = objSecurity.EAGet("Site", "SiteName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs2.EOF = False Then
                    Do
                        If IsDBNull(rs2.Fields("SiteName").Value) = False Then
                            AssetSite.Items.Add(New ListItem(rs2.Fields("SiteName").Value, rs2.Fields("SiteName").Value))
                        End If
                        rs2.MoveNext()
                    Loop Until rs2.EOF = True
                End If
                rs2.Close()
                objSecurity = Nothing
            End If

            Organization.Items.Clear()
            If IsDBNull(rs.Fields("OrganizationName").Value) = False Then
                Organization.Items.Add(New ListItem(rs.Fields("OrganizationName").Value, rs.Fields("OrganizationName").Value))
            End If
            Organization.Items.Add(New ListItem("", ""))
            ' Organizations are filtered only by the selected site's name. There is no branch for
            ' a company or unit without a site.
            If IsNothing(AssetSite.SelectedItem) = False Then
                If Trim(AssetSite.SelectedItem.Text) <> "" Then
                    objSecurity = CreateObject("EasyAccess.biz")
                    rs2 = objSecurity.EAGet("Organization", "OrganizationName", "SiteName = '" & Replace(Trim(AssetSite.SelectedItem.Text), "'", "''") & "'", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rs2.EOF = False Then
                        Do
                            If IsDBNull(rs2.Fields("OrganizationName").Value) = False Then
                                Organization.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationName").Value))
                            End If
                            rs2.MoveNext()
                        Loop Until rs2.EOF = True
                    End If
                    rs2.Close()
                    objSecurity = Nothing
                End If
            End If

            ' Unattached organizations need all three higher levels blank, following the same
            ' pattern as the site list.
            If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(AssetSite.SelectedItem.Text) = "" Then
                objSecurity = CreateObject("EasyAccess.biz")
                rs2 = objSecurity.EAGet("Organization", "OrganizationName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null)", 99999, "OrganizationName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs2.EOF = False Then
                    Do
                        If IsDBNull(rs2.Fields("OrganizationName").Value) = False Then
                            Organization.Items.Add(New ListItem(rs2.Fields("OrganizationName").Value, rs2.Fields("OrganizationName").Value))
                        End If
                        rs2.MoveNext()
                    Loop Until rs2.EOF = True
                End If
                rs2.Close()
                objSecurity = Nothing
            End If

            Department.Items.Clear()
            If IsDBNull(rs.Fields("DepartmentName").Value) = False Then
                Department.Items.Add(New ListItem(rs.Fields("DepartmentName").Value, rs.Fields("DepartmentName").Value))
            End If
            Department.Items.Add(New ListItem("", ""))
            ' Departments are filtered by the selected organization's name, the last link in the
            ' chain from contact to department.
            If IsNothing(Organization.SelectedItem) = False Then
                If Trim(Organization.SelectedItem.Text) <> "" Then
                    objSecurity = CreateObject("EasyAccess.biz")
                    rs2 = objSecurity.EAGet("Department", "DepartmentName", "OrganizationName = '" & Replace(Trim(Organization.SelectedItem.Text), "'", "''") & "'", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If rs2.EOF = False Then
                        Do
                            If IsDBNull(rs2.Fields("DepartmentName").Value) = False Then
                                Department.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentName").Value))
                            End If
                            rs2.MoveNext()
                        Loop Until rs2.EOF = True
                    End If
                    rs2.Close()
                    objSecurity = Nothing
                End If
            End If

            ' Departments tied to no company, unit, site or organization are offered only when all
            ' four selections above are blank.
            If Trim(Company.SelectedItem.Text) = "" And Trim(BusinessUnit.SelectedItem.Text) = "" And Trim(AssetSite.SelectedItem.Text) = "" And Trim(Organization.SelectedItem.Text) = "" Then
                objSecurity = CreateObject("EasyAccess.biz")
                rs2 = objSecurity.EAGet("Department", "DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 99999, "DepartmentName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If rs2.EOF = False Then
                    Do
                        If IsDBNull(rs2.Fields("DepartmentName").Value) = False Then
                            Department.Items.Add(New ListItem(rs2.Fields("DepartmentName").Value, rs2.Fields("DepartmentName").Value))
                        End If
                        rs2.MoveNext()
                    Loop Until rs2.EOF = True
                End If
                rs2.Close()
                objSecurity = Nothing
            End If

        End If
        ' rs is closed whether or not a contact was found. If an earlier error jumped straight to
        ' NextStep, this line is skipped.
        rs.Close()
        objBiz = Nothing
' This is the target of the On Error jump. Reaching it from an error leaves any partly filled
' lists as they are.
NextStep:
    End Sub

End Class
