' When a provider company is chosen, the page resets the business unit, site, organization,
' department and contact lists and refills them with entities stored directly under that company.
' Each list is reset to one blank entry at index 0. It is then filled from an ADODB recordset
' returned by the late-bound EasyAccess.biz object's EAGet call. Session values steer error
' handling, the timeout redirect and the login details passed with every query.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports ADODB
Imports System.Data.SqlClient

Partial Class sla
    Inherits System.Web.UI.Page


    '********************************************************* 
    'If the change is coming from the CompanyID Field
    '   Wipe out the values in the sub-fields
    '   Search for all the appropriate lower level entities
    '*********************************************************
    Private Sub ProviderCompany_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderCompany.SelectedIndexChanged
        ' When Session("Tracing") is "False", any runtime error jumps to L0 and the handler ends
        ' quietly, leaving the lists as far as they had been filled.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' A missing LoggedIn value is treated as an expired session, which is dropped before the
        ' redirect to the login page.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim bizObject As Object
        Dim I As Object
        Dim rs As New ADODB.Recordset
        Dim SelectedName As String

        I = 0
        SelectedName = ProviderCompany.SelectedItem.Text
        ' Each child list keeps a blank item at index 0 so the level can stay unselected, and the
        ' fill loops below count their indexes from that slot.
        ProviderBusinessUnit.Items.Clear()
        ProviderBusinessUnit.Items.Add(" ")
        ProviderBusinessUnit.Items(0).Text = " "
        ProviderSite.Items.Clear()
        ProviderSite.Items.Add(" ")
        ProviderSite.Items(0).Text = " "
        ProviderOrganization.Items.Clear()
        ProviderOrganization.Items.Add(" ")
        ProviderOrganization.Items(0).Text = " "
        ProviderDepartment.Items.Clear()
        ProviderDepartment.Items.Add(" ")
        ProviderDepartment.Items(0).Text = " "
        ProviderContact.Items.Clear()
        ProviderContact.Items.Add(" ")
        ProviderContact.Items(0).Text = " "
        ' A blank or whitespace-only company name leaves these four lists holding only the blank
        ' entry.
        If Not IsNothing(ProviderCompany.SelectedItem) And Not Trim(SelectedName) = "" Then
            'Business Unit
            I = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Single quotes in the name are doubled so it stays inside the quoted filter literal,
            ' e.g. O'Neil becomes O''Neil.
            rs = bizObject.EAGet("BusinessUnit", "BusinessUnitName", "CompanyName = '" & Replace(SelectedName, "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        I = I + 1
                        ProviderBusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                        ' With rows "East", null, "West", the names land at indexes 1 and 2, and
                        ' their text is set at those indexes.
                        ProviderBusinessUnit.Items(CInt(I)).Text = rs.Fields("BusinessUnitName").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            ' The recordset is closed and the business object released before rs and bizObject are
            ' reused for the next level.
            rs.Close()
            bizObject = Nothing
            'Site
            bizObject = CreateObject("EasyAccess.biz")
            ' Only sites with no business unit are offered, i.e. sites attached directly to the
            ' company.
            rs = bizObject.EAGet("Site", "SiteName", "CompanyName = '" & Replace(SelectedName, "'", "''") & "' AND BusinessUnitName IS NULL", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            I = 0
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("SiteName").Value) Then
                        I = I + 1
                        ProviderSite.Items.Add(rs.Fields("SiteName").Value)
                        ProviderSite.Items(CInt(I)).Text = rs.Fields("SiteName").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            bizObject = Nothing

            'Organization
            bizObject = CreateObject("EasyAccess.biz")
            ' Each lower level adds an IS NULL test for every level above it, so an organization
            ' listed here belongs to neither a business unit nor a site.
            rs = bizObject.EAGet("Organization", "OrganizationName", "CompanyName = '" & Replace(SelectedName, "'", "''") & "' AND BusinessUnitName IS NULL AND SiteName IS NULL", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            I = 0
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        I = I + 1
                        ProviderOrganization.Items.Add(rs.Fields("OrganizationName").Value)
                        ProviderOrganization.Items(CInt(I)).Text = rs.Fields("OrganizationName").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            bizObject = Nothing

            'Department
            bizObject = CreateObject("EasyAccess.biz")
            rs = bizObject.EAGet("Department", "DepartmentName", "CompanyName = '" & Replace(SelectedName, "'", "''") & "' AND BusinessUnitName IS NULL AND SiteName IS NULL and OrganizationName IS NULL", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            I = 0
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        I = I + 1
                        ProviderDepartment.Items.Add(rs.Fields("DepartmentName").Value)
                        ProviderDepartment.Items(CInt(I)).Text = rs.Fields("DepartmentName").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            bizObject = Nothing
        End If
        'Contact
        bizObject = CreateObject("EasyAccess.biz")
        ' Contacts are filtered on DepartmentID rather than a department name, and each ContactID
        ' serves as both the item value and its displayed text.
        rs = bizObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(SelectedName, "'", "''") & "' AND BusinessUnitName IS NULL AND SiteName IS NULL and OrganizationName IS NULL AND DepartmentID IS NULL", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        I = 0
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("ContactID").Value) Then
                    I = I + 1
                    ProviderContact.Items.Add(rs.Fields("ContactID").Value)
                    ProviderContact.Items(CInt(I)).Text = rs.Fields("ContactID").Value
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        bizObject = Nothing
        ' Focus moves to the business unit list, the first of the refreshed child lists.
        SetFocus(ProviderBusinessUnit)
' L0 is the target of the error jump set at the top; reaching it just ends the handler.
L0:
    End Sub
End Class
