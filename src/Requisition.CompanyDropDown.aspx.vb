' Reloads the requisition form's dependent drop-down lists when the user picks a company: business
' units, sites, organizations, departments, products and contacts. Each list is filled from a
' late-bound business object's EAGet query, which also receives the session's login type, login ID
' and session ID. One criteria string built from the chosen company drives the first four lists.
' When the blank company is chosen, that string gains an extra "ID is 0 or null" clause after each
' list, so each later list is narrowed further. A missing login ends the session before any query
' runs.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Mail
Imports System.Web.HttpUtility
Imports System.Web.UI.WebControls
Partial Public Class Requisition
    Inherits System.Web.UI.Page

    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        ' Only when tracing is "False" does a runtime error jump to the label at the end, leaving
        ' the remaining lists as they were at that point; otherwise errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' A missing LoggedIn value means the session has expired, so the session is dropped and
        ' the user is sent to the login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oData As DataSet
        Dim oRow As DataRow
        Dim sSelectedValue2, sCriteria As String
        Dim j As Object = 0
        Dim oBiz As Object
        Dim sValue2 As String = ""

        ' A blank company text matches rows whose CompanyID is 0 or null; otherwise rows are
        ' matched by company name, with single quotes doubled so O'Neil becomes 'O''Neil' inside
        ' the SQL literal.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                sCriteria = "(CompanyID = 0 or CompanyID is Null) "
            Else
                sCriteria = "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        'Populate the BusinessUnit Combo, using the same criteria as population of the Company combo
        BusinessUnit.Items.Clear()
        ' Every list starts with a blank entry of value 0 at index 0, so j counts the index of the
        ' item just added; rows with a null name are skipped without advancing j, keeping Items(j)
        ' aligned with the new item.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items(0).Text = " "
        BusinessUnit.Items(0).Value = 0

        j = 0 'nItemIndex
        oBiz = CreateObject("BizClass.NET")
        ' EAGet arguments are table, field list, criteria, a 9999-row cap, sort order, then the
        ' caller's session identity.
        oData = oBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", sCriteria, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oData.Tables(0).Rows.Count >= 1 Then
            For Each oRow In oData.Tables(0).Rows
                If Not IsDBNull(oRow("BusinessUnitName")) Then
                    j += 1
                    BusinessUnit.Items.Add(oRow("BusinessUnitName").ToString())
                    BusinessUnit.Items(j).Text = oRow("BusinessUnitName").ToString()
                    BusinessUnit.Items(j).Value = oRow("BusinessUnitID").ToString()
                End If
            Next
        End If
        oData.Dispose()
        oBiz = Nothing

        ' With a blank company the filter accumulates, e.g. sites use "(CompanyID = 0 or CompanyID
        ' is Null)  and (BusinessUnitID = 0 or BusinessUnitID is Null) " and departments carry
        ' three such clauses; with a named company all four lists share the company-name filter
        ' unchanged.
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then  ' That is, a selection has been made
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then ' Value is NULL or, meaningless to add the following
                sCriteria &= " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If

        SiteDropDownList.Items.Clear()
        SiteDropDownList.Items.Add(" ")
        SiteDropDownList.Items(0).Text = " "
        SiteDropDownList.Items(0).Value = 0

        ' Sites are filled the same way as business units, using the possibly extended criteria.
        j = 0 'nItemIndex
        oBiz = CreateObject("BizClass.NET")
        oData = oBiz.EAGet("Site", "SiteID, SiteName", sCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oData.Tables(0).Rows.Count > 0 Then
            For Each oRow In oData.Tables(0).Rows
                If Not IsDBNull(oRow("SiteName")) Then
                    j += 1
                    SiteDropDownList.Items.Add(oRow("SiteName").ToString())
                    SiteDropDownList.Items(j).Text = oRow("SiteName").ToString()
                    SiteDropDownList.Items(j).Value = oRow("SiteID").ToString()
                End If
            Next
        End If
        oData.Dispose()
        oBiz = Nothing

        If SiteDropDownList.Items.Count < 1 Then SiteDropDownList.Items.Add(New ListItem(" ", 0)) 'This will handle if sFields (SiteID, SiteName) is empty, e.g., in 6.5.5

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then  ' That is, a selection has been made
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then ' Value is NULL or, meaningless to add the following
                sCriteria &= " and (SiteID = 0 or SiteID is Null) "
            End If
        End If

        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0

        ' Organizations follow the same pattern, with one more clause added first when the company
        ' is blank.
        j = 0 'nItemIndex
        oBiz = CreateObject("BizClass.NET")
        oData = oBiz.EAGet("Organization", "OrganizationID, OrganizationName", sCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oData.Tables(0).Rows.Count > 0 Then
            For Each oRow In oData.Tables(0).Rows
                If Not IsDBNull(oRow("OrganizationName")) Then
                    j += 1
                    Organization.Items.Add(oRow("OrganizationName").ToString())
                    Organization.Items(j).Text = oRow("OrganizationName").ToString()
                    Organization.Items(j).Value = oRow("OrganizationID").ToString()
                End If
            Next
        End If
        oData.Dispose()
        oBiz = Nothing

        If Organization.Items.Count < 1 Then Organization.Items.Add(New ListItem(" ", 0)) 'This will handle if sFields (OrganizationID, OrganizationName) is empty, e.g., in 6.5.5

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then  ' That is, a selection has been made
            If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then ' Value is NULL or, meaningless to add the following
                sCriteria &= " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0

        j = 0 'nItemIndex
        oBiz = CreateObject("BizClass.NET")
        oData = oBiz.EAGet("Department", "DepartmentID, DepartmentName", sCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oData.Tables(0).Rows.Count > 0 Then
            For Each oRow In oData.Tables(0).Rows
                If Not IsDBNull(oRow("DepartmentName")) Then
                    j += 1
                    Department.Items.Add(oRow("DepartmentName").ToString())
                    Department.Items(j).Text = oRow("DepartmentName").ToString()
                    Department.Items(j).Value = oRow("DepartmentID").ToString()
                End If
            Next
        End If
        oData.Dispose()
        oBiz = Nothing

        'Load Product for the selected Company
        If Not IsNothing(Product.SelectedItem) Then
            ' The current product text is remembered before the list is cleared and re-added as
            ' the first entry, so a value not returned by the new query still stays selectable; a
            ' blank entry follows it.
            sSelectedValue2 = Product.SelectedItem.Text
        End If
        Product.Items.Clear()
        Product.Items.Add(sSelectedValue2) 'Add it back in case it's not on the list
        Product.Items.Add(" ")

        sValue2 = ""
        If Not IsNothing(CompanyDropDownList.SelectedItem) Then 'This is not necessary, because Me.AllowCompany = False for all Requesters (7010)
            oBiz = CreateObject("BizClass.NET")
            ' Products come from categorizations for the Requisition module (or none), whose
            ' company is the chosen one, blank, or a group the logged-in agent belongs to; the
            ' grouping clause is appended inside the criteria string itself.
            oData = oBiz.EAGet("Categorizations", "Product", "(EAModule = 'Requisition' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oRow In oData.Tables(0).Rows
                If Not IsDBNull(oRow("Product")) Then
                    ' sValue2 holds the previous row's product, so only adjacent repeats are
                    ' dropped; with the ascending sort, rows A, A, B add A and B once each.
                    If sValue2 <> oRow("Product").ToString() Then
                        Product.Items.Add(oRow("Product").ToString())
                    End If
                    sValue2 = oRow("Product").ToString()
                End If
            Next
            oData.Dispose()
            oBiz = Nothing
        End If

        If Not IsNothing(CompanyDropDownList.SelectedItem) Then
            Dim sSelectedValue3 As String
            ' A blank current contact leaves sSelectedValue3 unset, so nothing meaningful is
            ' carried over.
            If Not IsNothing(ContactID.SelectedItem) Then
                If Trim(ContactID.SelectedItem.Text) = "" Then
                    'Do Nothing
                Else
                    sSelectedValue3 = ContactID.SelectedItem.Text
                End If
            End If

            ContactID.Items.Clear()
            ' The previous contact is re-added first, then an empty entry, then the company's
            ' contacts in ContactID order, with adjacent duplicates dropped as for products.
            ContactID.Items.Add(sSelectedValue3) 'Add it back in case it's not on the list
            ContactID.Items.Add("")
            sValue2 = ""

            oBiz = CreateObject("BizClass.NET")
            oData = oBiz.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            For Each oRow In oData.Tables(0).Rows
                If Not IsDBNull(oRow("ContactID")) Then
                    If sValue2 <> oRow("ContactID").ToString() Then
                        ContactID.Items.Add(oRow("ContactID").ToString())
                    End If
                    sValue2 = oRow("ContactID").ToString()
                End If
            Next
            oData.Dispose()
            oBiz = Nothing
        End If

        ' Focus moves to the business unit list, the next choice in the chain.
        SetFocus(BusinessUnit)

' Error jumps land here and end the handler, so lists after the failing query keep whatever they
' held before.
Err_Renamed:

    End Sub

End Class
