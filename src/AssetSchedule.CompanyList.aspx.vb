Imports System.Web.Mail

Imports Microsoft.Sales.FreeTextBoxControls

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the dependent lists after the company changes. A blank company refills business
    ''' unit, site, organization and department with entries tied to no parent. A named company
    ''' loads its business units and unassigned sites, and resets organization and department to a
    ''' blank entry. Tier1 and AssignedTo are rebuilt afterwards, each keeping the earlier
    ''' selection's text as its first item.
    ''' </summary>
    Private Sub Company_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        Dim ContactItem As String
        Dim ClassificationItem As String
        ' Errors are trapped only when Session("Tracing") is "False". The handler label sits at
        ' the very end, so a failure ends the method with the lists filled only as far as they
        ' got. Any other value lets the error surface.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Rs As New ADODB.Recordset
        ' i holds the index of the last item added. Index 0 is the blank " " / 0 entry added
        ' before each loop.
        Dim i As Object = 0
        Dim objScreen As Object
        Dim SQL As String = ""
        'if changing company then need to clear out other dropdowns and populate with blanks
        If Not IsNothing(Company.SelectedItem) Then
            ' A whitespace-only company name counts as no company, so each list gets only the
            ' entries that have no owner above them.
            If Trim(Company.SelectedItem.Text) = "" Then
                BusinessUnit.Items.Clear()
                BusinessUnit.Items.Add(" ")
                BusinessUnit.Items(0).Text = " "
                BusinessUnit.Items(0).Value = 0
                i = 0
                objScreen = CreateObject("EasyAccess.biz")
                ' With no company chosen, only business units whose CompanyID is 0 or NULL are
                ' offered.
                Rs = objScreen.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then
                    Rs.MoveFirst()
                    Do While Not Rs.EOF
                        ' Rows with a NULL name are skipped without moving i, so i always equals
                        ' the index of the item just added. For example, rows "East", NULL, "West"
                        ' land at 1 and 2.
                        If Not IsDBNull(Rs.Fields("BusinessUnitName").Value) Then
                            i = i + 1
                            BusinessUnit.Items.Add(Rs.Fields("BusinessUnitName").Value)
                            BusinessUnit.Items(i).Text = Rs.Fields("BusinessUnitName").Value
                            BusinessUnit.Items(i).Value = Rs.Fields("BusinessUnitID").Value
                        End If
                        Rs.MoveNext()
                    Loop
                End If
                Rs.Close()
                objScreen = Nothing

                ScheduleSite.Items.Clear()
                ScheduleSite.Items.Add(" ")
                ScheduleSite.Items(0).Text = " "
                ScheduleSite.Items(0).Value = 0
                i = 0
                objScreen = CreateObject("EasyAccess.biz")
                ' Sites are offered only when tied to neither a business unit nor a company.
                Rs = objScreen.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then
                    Rs.MoveFirst()
                    Do While Not Rs.EOF
                        If Not IsDBNull(Rs.Fields("SiteName").Value) Then
                            i = i + 1
                            ScheduleSite.Items.Add(Rs.Fields("SiteName").Value)
                            ScheduleSite.Items(i).Text = Rs.Fields("SiteName").Value
                            ScheduleSite.Items(i).Value = Rs.Fields("SiteID").Value
                        End If
                        Rs.MoveNext()
                    Loop
                End If
                Rs.Close()
                objScreen = Nothing
                If ScheduleSite.Items.Count < 1 Then
                    ScheduleSite.Items.Add(New ListItem(" ", 0))
                End If

                Organization.Items.Clear()
                Organization.Items.Add(" ")
                Organization.Items(0).Text = " "
                Organization.Items(0).Value = 0
                i = 0
                objScreen = CreateObject("EasyAccess.biz")
                ' Organizations must have no site, business unit or company.
                Rs = objScreen.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then
                    Rs.MoveFirst()
                    Do While Not Rs.EOF
                        If Not IsDBNull(Rs.Fields("OrganizationName").Value) Then
                            i = i + 1
                            Organization.Items.Add(Rs.Fields("OrganizationName").Value)
                            Organization.Items(i).Text = Rs.Fields("OrganizationName").Value
                            Organization.Items(i).Value = Rs.Fields("OrganizationID").Value
                        End If
                        Rs.MoveNext()
                    Loop
                End If
                Rs.Close()
                objScreen = Nothing
                If Organization.Items.Count < 1 Then
                    Organization.Items.Add(New ListItem(" ", 0))
                End If

                Department.Items.Clear()
                Department.Items.Add(" ")
                Department.Items(0).Text = " "
                Department.Items(0).Value = 0
                i = 0
                objScreen = CreateObject("EasyAccess.biz")
                ' Departments must be unassigned at all four levels above them.
                Rs = objScreen.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not Rs.EOF Then
                    Rs.MoveFirst()
                    Do While Not Rs.EOF
                        If Not IsDBNull(Rs.Fields("DepartmentName").Value) Then
                            i = i + 1
                            Department.Items.Add(Rs.Fields("DepartmentName").Value)
                            Department.Items(i).Text = Rs.Fields("DepartmentName").Value
                            Department.Items(i).Value = Rs.Fields("DepartmentID").Value
                        End If
                        Rs.MoveNext()
                    Loop
                End If
                Rs.Close()
                objScreen = Nothing
                If Department.Items.Count < 1 Then
                    Department.Items.Add(New ListItem(" ", 0))
                End If

            End If
        End If
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) <> "" Then
                ' Business units are matched by company name, not by the selected item's value.
                If Company.SelectedItem.Value <> "" Then
                    BusinessUnit.Items.Clear()
                    BusinessUnit.Items.Add(" ")
                    BusinessUnit.Items(0).Text = " "
                    BusinessUnit.Items(0).Value = 0
                    i = 0
                    objScreen = CreateObject("EasyAccess.biz")
                    ' Apostrophes are doubled so that a name such as O'Neil stays one SQL string
                    ' literal. The name is trimmed before matching.
                    Rs = objScreen.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If Not Rs.EOF Then
                        Rs.MoveFirst()
                        Do While Not Rs.EOF
                            If Not IsDBNull(Rs.Fields("BusinessUnitName").Value) Then
                                i = i + 1
                                BusinessUnit.Items.Add(Rs.Fields("BusinessUnitName").Value)
                                BusinessUnit.Items(i).Text = Rs.Fields("BusinessUnitName").Value
                                BusinessUnit.Items(i).Value = Rs.Fields("BusinessUnitID").Value
                            End If
                            Rs.MoveNext()
                        Loop
                    End If
                    Rs.Close()
                    objScreen = Nothing
                    ScheduleSite.Items.Clear()
                    ' Here the blank site entry has empty text and an empty value. It is not the "
                    ' " / 0 entry used for the other lists.
                    ScheduleSite.Items.Add(New ListItem("", ""))
                    If Not IsNothing(Company.SelectedItem) Then
                        If Trim(Company.SelectedItem.Text) <> "" Then
                            objScreen = CreateObject("EasyAccess.biz")
                            ' Only sites of this company that have no business unit are listed.
                            ' BusinessUnit_SelectedIndexChanged reloads sites once a unit is
                            ' picked.
                            Rs = objScreen.EAGet("Site", "SiteID, SiteName", "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                            If Not Rs.EOF Then
                                Do Until Rs.EOF
                                    ' A row is added only when both name and ID are present, so no
                                    ' item gets a NULL value.
                                    If Not IsDBNull(Rs.Fields("SiteName").Value) And Not IsDBNull(Rs.Fields("SiteID").Value) Then
                                        ScheduleSite.Items.Add(New ListItem(Rs.Fields("SiteName").Value, Rs.Fields("SiteID").Value))
                                    End If
                                    Rs.MoveNext()
                                Loop
                            End If
                            Rs.Close()
                            objScreen = Nothing
                        End If
                    End If
                    ' Organization and department depend on the site, which is now unselected, so
                    ' both shrink to the blank " " / 0 entry.
                    Organization.Items.Clear()
                    Organization.Items.Add(" ")
                    Organization.Items(0).Text = " "
                    Organization.Items(0).Value = 0
                    Department.Items.Clear()
                    Department.Items.Add(" ")
                    Department.Items(0).Text = " "
                    Department.Items(0).Value = 0
                End If
            End If
        End If

        ' The earlier Tier1 text is kept as the first item, followed by a blank. The list is
        ' cleared even when no company is selected, and then only these two entries remain.
        If Not IsNothing(Tier1.SelectedItem) Then ClassificationItem = Tier1.SelectedItem.Text
        Tier1.Items.Clear()
        Tier1.Items.Add(ClassificationItem)
        Tier1.Items.Add(" ")
        SQL = ""
        If Not IsNothing(Company.SelectedItem) Then
            objScreen = CreateObject("EasyAccess.biz")
            ' A product is kept when its module is 'Change', empty or NULL, and its company is the
            ' selected name, empty or NULL, or a group the logged-in agent belongs to. "Group by
            ' Product" rides at the end of the filter. Unlike the lookups above, the company text
            ' is not trimmed here.
            Rs = objScreen.EAGet("Categorizations", "Product", "(EAModule = 'Change' or EAModule = '' or EAModule is Null) And (Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rs.EOF Then
                Rs.MoveFirst()
            End If
            Do While Not Rs.EOF
                If Not IsDBNull(Rs.Fields("Product").Value) Then
                    ' SQL is reused to hold the previous product. Because rows come back in
                    ' ascending order, adjacent repeats are dropped. For example, "Alpha",
                    ' "Alpha", "Beta" adds Alpha and Beta.
                    If SQL <> Rs.Fields("Product").Value Then
                        Tier1.Items.Add(Rs.Fields("Product").Value)
                    End If
                    SQL = Rs.Fields("Product").Value
                End If
                Rs.MoveNext()
            Loop
            Rs.Close()
            objScreen = Nothing
        End If

        If Not IsNothing(Company.SelectedItem) Then
            If Not IsNothing(AssignedTo.SelectedItem) Then
                ' Only a non-blank earlier contact is carried over. Otherwise ContactItem stays
                ' unset.
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then ContactItem = AssignedTo.SelectedItem.Text
            End If
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(ContactItem)
            AssignedTo.Items.Add(" ")
            SQL = ""
            objScreen = CreateObject("EasyAccess.biz")
            ' Contacts are matched on company name alone. Department_SelectedIndexChanged later
            ' narrows them by business unit, site, organization and department.
            Rs = objScreen.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Rs.EOF Then
                Rs.MoveFirst()
            End If
            Do While Not Rs.EOF
                If Not IsDBNull(Rs.Fields("ContactID").Value) Then
                    ' Duplicates are dropped the same way as the products above, relying on the
                    ' ContactID ascending order.
                    If SQL <> Rs.Fields("ContactID").Value Then
                        AssignedTo.Items.Add(Rs.Fields("ContactID").Value)
                    End If
                    SQL = Rs.Fields("ContactID").Value
                End If
                Rs.MoveNext()
            Loop
            Rs.Close()
            objScreen = Nothing
        End If

        'goto avoided unnecessary errors.  need this so that regardless of error the procedure exits
ErrorHandler:

    End Sub

End Class
