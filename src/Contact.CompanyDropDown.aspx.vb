' Refreshes a contact page's dependent pick lists when the company selection changes, and copies
' the chosen company's address into the contact fields. Two independent branches run on the
' selection. A blank company fills business unit, site, organization and department with records
' that have no parent assigned, meaning a parent ID of 0 or null. A non-blank, nonzero company
' loads that company's business units and its sites that have no business unit, resets
' organization and department to a blank entry, and reads the company record. Every list is
' rebuilt from a recordset returned by EAGet on an EasyAccess.biz COM object, with a blank entry
' of value 0 at index 0.
Partial Class Contact
    Inherits System.Web.UI.Page

    Private Sub CompanyDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDown.SelectedIndexChanged
        ' Only when the session's Tracing value is "False" does a runtime error jump to L0. The
        ' handler then ends quietly and can leave some lists half rebuilt. Otherwise the error
        ' propagates.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ' A lost session sends the user to the login page before any query runs, with a flag that
        ' marks the redirect as a timeout.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' itemCount holds the index of the last item added. Because the blank entry occupies index
        ' 0, the nth kept row lands at index n, and Items(itemCount) addresses the item just
        ' added.
        Dim itemCount, easyAccess As Object
        Dim rs As New ADODB.Recordset
        itemCount = 0

        ' The blank-company branch loads unassigned records for all four lists.
        If Not IsNothing(CompanyDropDown.SelectedItem) AndAlso Trim(CompanyDropDown.SelectedItem.Text) = "" Then
            BusinessUnitDropdown.Items.Clear()
            BusinessUnitDropdown.Items.Add(" ")
            BusinessUnitDropdown.Items(0).Text = " "
            ' The blank entry's value 0 matches the "= 0 or Is Null" convention that the filters
            ' below use for an unassigned parent.
            BusinessUnitDropdown.Items(0).Value = 0
            itemCount = 0
            easyAccess = CreateObject("EasyAccess.biz")
            ' EAGet receives the table, the column list, a filter, a sort order, and the session's
            ' login type, login ID and session ID.
            rs = easyAccess.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    ' Rows with a null name are skipped without incrementing itemCount, which
                    ' keeps the counter aligned with Items. For rows A, null, B, A lands at index
                    ' 1 and B at index 2.
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        itemCount = itemCount + 1
                        BusinessUnitDropdown.Items.Add(rs.Fields("BusinessUnitName").Value)
                        BusinessUnitDropdown.Items(itemCount).Text = rs.Fields("BusinessUnitName").Value
                        BusinessUnitDropdown.Items(itemCount).Value = rs.Fields("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            easyAccess = Nothing

            SiteDropDown.Items.Clear()
            SiteDropDown.Items.Add(" ")
            SiteDropDown.Items(0).Text = " "
            SiteDropDown.Items(0).Value = 0
            itemCount = 0
            easyAccess = CreateObject("EasyAccess.biz")
            ' Sites are listed only when they are tied to neither a business unit nor a company.
            rs = easyAccess.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("SiteName").Value) Then
                        itemCount = itemCount + 1
                        SiteDropDown.Items.Add(rs.Fields("SiteName").Value)
                        SiteDropDown.Items(itemCount).Text = rs.Fields("SiteName").Value
                        SiteDropDown.Items(itemCount).Value = rs.Fields("SiteID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            easyAccess = Nothing
            If SiteDropDown.Items.Count < 1 Then
                SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
            End If

            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(" ")
            OrganizationDropDown.Items(0).Text = " "
            OrganizationDropDown.Items(0).Value = 0
            itemCount = 0
            easyAccess = CreateObject("EasyAccess.biz")
            ' Organizations must have no site, business unit or company.
            rs = easyAccess.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                        itemCount = itemCount + 1
                        OrganizationDropDown.Items.Add(rs.Fields("OrganizationName").Value)
                        OrganizationDropDown.Items(itemCount).Text = rs.Fields("OrganizationName").Value
                        OrganizationDropDown.Items(itemCount).Value = rs.Fields("OrganizationID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            easyAccess = Nothing
            If OrganizationDropDown.Items.Count < 1 Then
                OrganizationDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
            End If

            DepartmentDropDown.Items.Clear()
            DepartmentDropDown.Items.Add(" ")
            DepartmentDropDown.Items(0).Text = " "
            DepartmentDropDown.Items(0).Value = 0
            itemCount = 0
            easyAccess = CreateObject("EasyAccess.biz")
            ' Departments must be unassigned on all four parent IDs: company, business unit, site
            ' and organization.
            rs = easyAccess.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                        itemCount = itemCount + 1
                        DepartmentDropDown.Items.Add(rs.Fields("DepartmentName").Value)
                        DepartmentDropDown.Items(itemCount).Text = rs.Fields("DepartmentName").Value
                        DepartmentDropDown.Items(itemCount).Value = rs.Fields("DepartmentID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            easyAccess = Nothing
            If DepartmentDropDown.Items.Count < 1 Then
                DepartmentDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
            End If
        End If

        ' This is a separate If, not an ElseIf. A selection with non-blank text but value 0
        ' matches neither branch, so every list keeps its current contents.
        If Not IsNothing(CompanyDropDown.SelectedItem) AndAlso Trim(CompanyDropDown.SelectedItem.Text) <> "" AndAlso CompanyDropDown.SelectedItem.Value <> 0 Then
            BusinessUnitDropdown.Items.Clear()
            BusinessUnitDropdown.Items.Add(" ")
            BusinessUnitDropdown.Items(0).Text = " "
            BusinessUnitDropdown.Items(0).Value = 0
            itemCount = 0
            easyAccess = CreateObject("EasyAccess.biz")
            ' CLng turns the selected value into a whole number before it is joined into the
            ' filter. A value of "42" yields the filter "CompanyID = 42".
            rs = easyAccess.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value), 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                        itemCount = itemCount + 1
                        BusinessUnitDropdown.Items.Add(rs.Fields("BusinessUnitName").Value)
                        BusinessUnitDropdown.Items(itemCount).Text = rs.Fields("BusinessUnitName").Value
                        BusinessUnitDropdown.Items(itemCount).Value = rs.Fields("BusinessUnitID").Value
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            easyAccess = Nothing

            SiteDropDown.Items.Clear()
            ' In this branch the site list's blank entry has empty text rather than a space. Rows
            ' are added through the ListItem constructor, so no index counter is needed.
            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem("", 0))
            If Not IsNothing(CompanyDropDown.SelectedItem) AndAlso IsNumeric(CompanyDropDown.SelectedItem.Value) Then
                easyAccess = CreateObject("EasyAccess.biz")
                ' Only this company's sites that have no business unit are listed.
                rs = easyAccess.EAGet("Site", "SiteID, SiteName", "(CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value) & ") and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    Do While Not rs.EOF
                        ' A row is added only when both its name and its ID are non-null.
                        If Not IsDBNull(rs.Fields("SiteName").Value) And Not IsDBNull(rs.Fields("SiteID").Value) Then
                            SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(rs.Fields("SiteName").Value, rs.Fields("SiteID").Value))
                        End If
                        rs.MoveNext()
                    Loop
                End If
            End If
            rs.Close()
            easyAccess = Nothing

            ' Organization and department are reduced to the blank entry only. They are not
            ' queried in this branch.
            OrganizationDropDown.Items.Clear()
            OrganizationDropDown.Items.Add(" ")
            OrganizationDropDown.Items(0).Text = " "
            OrganizationDropDown.Items(0).Value = 0
            DepartmentDropDown.Items.Clear()
            DepartmentDropDown.Items.Add(" ")
            DepartmentDropDown.Items(0).Text = " "
            DepartmentDropDown.Items(0).Value = 0

            easyAccess = CreateObject("EasyAccess.biz")
            ' The company's own record is read so that its address can be copied into the contact
            ' fields.
            rs = easyAccess.EAget("Company", "*", "CompanyID = " & CLng(CompanyDropDown.SelectedItem.Value), 99999, "CompanyName", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                ' Each field is copied only when it is non-null. A null leaves the text box
                ' holding whatever it had before, which may come from a previously chosen company.
                If Not IsDBNull(rs.Fields("StreetAddress").Value) Then
                    Address.Text = rs.Fields("StreetAddress").Value
                End If
                If Not IsDBNull(rs.Fields("City").Value) Then
                    City.Text = rs.Fields("City").Value
                End If
                If Not IsDBNull(rs.Fields("StateProv").Value) Then
                    ' The State list is not searched. Item 0's text and value are overwritten with
                    ' the company's state and that item is selected, so the list's first entry is
                    ' replaced.
                    State.Items(0).Text = rs.Fields("StateProv").Value
                    State.Items(0).Value = rs.Fields("StateProv").Value
                    State.SelectedIndex = 0
                End If
                If Not IsDBNull(rs.Fields("Country").Value) Then
                    Country.Text = rs.Fields("Country").Value
                End If
                If Not IsDBNull(rs.Fields("PCode").Value) Then
                    ZIP.Text = rs.Fields("PCode").Value
                End If
            End If
            rs.Close()
            easyAccess = Nothing
        End If
' L0 is the On Error target, and normal execution also falls through to it at the end of the
' handler.
L0:
    End Sub

End Class
