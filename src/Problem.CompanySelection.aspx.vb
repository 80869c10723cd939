' Rebuilds the page's dependent drop-down lists whenever a different company is picked in
' CompanyDropDownList. Each list is filled from a separate EAGet lookup on a fresh EasyAccess.biz
' object, passing the current session's login type, login ID and session ID. Business unit, site,
' organization and department share one criteria string that starts from the chosen company and,
' when the company text is blank, gains an extra clause before each later lookup. Product and
' contact lists keep their previous selection text as the first entry, followed by a blank entry
' and the looked-up values. Focus then moves to the business unit list.
Imports System.Web.UI
Partial Public Class Problem
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Private Sub CompanyDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyDropDownList.SelectedIndexChanged
        ' Error trapping is only switched on when the Tracing session value is "False"; otherwise
        ' errors surface normally so they can be traced.
        If Session("Tracing") = "False" Then
            'Do not trace
            On Error GoTo ERROR_HANDLER
        End If
        ' A missing LoggedIn session value means the session has expired, so the user is sent back
        ' to the login page with a flag instead of running the lookups.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Recs As New ADODB.Recordset
        Dim iRecCount As Integer
        Dim objEasyAccess As Object
        iRecCount = 0
        Dim strProduct As String = ""
        Dim strCriteria As String
        ' A blank company entry selects rows with no company (ID 0 or null); any other entry
        ' matches by name, with single quotes doubled so the name fits inside the quoted SQL
        ' literal.
        If IsNothing(Me.CompanyDropDownList.SelectedItem) = False Then
            If Trim(Me.CompanyDropDownList.SelectedItem.Text) = "" Then
                strCriteria = "(CompanyID = 0 or CompanyID is Null) "
            Else
                strCriteria = "CompanyName = '" & Replace(Me.CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'SWITCHING COMBO BOX FOR BusinessUnit
        Me.BusinessUnit.Items.Clear()
        ' Item 0 is a blank placeholder with value 0, so the first real row lands at index 1.
        Me.BusinessUnit.Items.Add(" ")
        Me.BusinessUnit.Items.Item(0).Text = " "
        Me.BusinessUnit.Items.Item(0).Value = 0
        iRecCount = 0
        objEasyAccess = CreateObject("EasyAccess.biz")
        Recs = objEasyAccess.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", strCriteria, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst is only called when the recordset has rows; an empty result leaves only the
        ' placeholder.
        If Recs.EOF = False Then
            Recs.MoveFirst()
            Do Until Recs.EOF = True
                ' Rows with a null name are skipped without bumping iRecCount, which keeps
                ' iRecCount equal to the index of the item just added; for example, three rows
                ' where the second name is null give items at indexes 1 and 2.
                If IsDBNull(Recs.Fields("BusinessUnitName").Value) = False Then
                    iRecCount = iRecCount + 1
                    Me.BusinessUnit.Items.Add(Recs.Fields("BusinessUnitName").Value)
                    Me.BusinessUnit.Items.Item(iRecCount).Text = Recs.Fields("BusinessUnitName").Value
                    Me.BusinessUnit.Items.Item(iRecCount).Value = Recs.Fields("BusinessUnitID").Value
                End If
                Recs.MoveNext()
            Loop
        End If
        Recs.Close()
        objEasyAccess = Nothing
        'MAKING FURTHER REFINEMENTS TO SCOPE OF CRITERIA USED FOR REMAINING BUSINESS RULE  LOOKUPS
        If IsNothing(Me.CompanyDropDownList.SelectedItem) = False Then
            ' For a blank company the criteria narrows step by step: the site lookup gets
            ' "(CompanyID = 0 or CompanyID is Null) and (BusinessUnitID = 0 or BusinessUnitID is
            ' Null)", and the next lookups each add one more clause. For a named company the
            ' criteria stays the plain CompanyName match for all four lists.
            If Trim(Me.CompanyDropDownList.SelectedItem.Text) = "" Then
                strCriteria = strCriteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If
        'SWITCHING COMBO BOX FOR SiteDropDown
        SiteDropDown.Items.Clear()
        SiteDropDown.Items.Add(" ")
        SiteDropDown.Items.Item(0).Text = " "
        SiteDropDown.Items.Item(0).Value = 0
        iRecCount = 0
        objEasyAccess = CreateObject("EasyAccess.biz")
        Recs = objEasyAccess.EAGet("Site", "SiteID, SiteName", strCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recs.EOF = False Then
            Recs.MoveFirst()
            Do Until Recs.EOF = True
                If IsDBNull(Recs.Fields("SiteName").Value) = False Then
                    iRecCount = iRecCount + 1
                    SiteDropDown.Items.Add(Recs.Fields("SiteName").Value)
                    SiteDropDown.Items.Item(iRecCount).Text = Recs.Fields("SiteName").Value
                    SiteDropDown.Items.Item(iRecCount).Value = Recs.Fields("SiteID").Value
                End If
                Recs.MoveNext()
            Loop
        End If
        Recs.Close()
        objEasyAccess = Nothing
        If Me.SiteDropDown.Items.Count < 1 Then
            Me.SiteDropDown.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        'MAKING FURTHER REFINEMENTS TO SCOPE OF CRITERIA USED FOR REMAINING BUSINESS RULE  LOOKUPS
        If IsNothing(Me.CompanyDropDownList.SelectedItem) = False Then
            ' Adds the site clause, so the organization lookup for a blank company requires no
            ' company, business unit or site.
            If Trim(Me.CompanyDropDownList.SelectedItem.Text) = "" Then
                strCriteria = strCriteria & " and (SiteID = 0 or SiteID is Null) "
            End If
        End If
        'SWITCHING COMBO BOX FOR Organization
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0
        iRecCount = 0
        objEasyAccess = CreateObject("EasyAccess.biz")
        Recs = objEasyAccess.EAGet("Organization", "OrganizationID, OrganizationName", strCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recs.EOF = False Then
            Recs.MoveFirst()
            Do Until Recs.EOF = True
                If IsDBNull(Recs.Fields("OrganizationName").Value) = False Then
                    iRecCount = iRecCount + 1
                    Organization.Items.Add(Recs.Fields("OrganizationName").Value)
                    Organization.Items.Item(iRecCount).Text = Recs.Fields("OrganizationName").Value
                    Organization.Items.Item(iRecCount).Value = Recs.Fields("OrganizationID").Value
                End If
                Recs.MoveNext()
            Loop
        End If
        Recs.Close()
        objEasyAccess = Nothing
        If Me.Organization.Items.Count < 1 Then
            Me.Organization.Items.Add(New System.Web.UI.WebControls.ListItem(" ", 0))
        End If
        'MAKING FURTHER REFINEMENTS TO SCOPE OF CRITERIA USED FOR REMAINING BUSINESS RULE  LOOKUPS
        If IsNothing(Me.CompanyDropDownList.SelectedItem) = False Then
            ' Adds the organization clause, so the department lookup for a blank company carries
            ' all four "0 or Null" conditions.
            If Trim(Me.CompanyDropDownList.SelectedItem.Text) = "" Then
                strCriteria = strCriteria & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If
        'SWITCHING COMBO BOX FOR Department
        Me.Department.Items.Clear()
        Me.Department.Items.Add(" ")
        Me.Department.Items.Item(0).Text = " "
        Me.Department.Items.Item(0).Value = 0
        iRecCount = 0
        objEasyAccess = CreateObject("EasyAccess.biz")
        Recs = objEasyAccess.EAGet("Department", "DepartmentID, DepartmentName", strCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Recs.EOF = False Then
            Recs.MoveFirst()
            Do Until Recs.EOF = True
                If IsDBNull(Recs.Fields("DepartmentName").Value) = False Then
                    iRecCount = iRecCount + 1
                    Me.Department.Items.Add(Recs.Fields("DepartmentName").Value)
                    Me.Department.Items.Item(iRecCount).Text = Recs.Fields("DepartmentName").Value
                    Me.Department.Items.Item(iRecCount).Value = Recs.Fields("DepartmentID").Value
                End If
                Recs.MoveNext()
            Loop
        End If
        Recs.Close()
        objEasyAccess = Nothing
        ' The current product text is saved before the list is cleared so it reappears as the
        ' first entry after the rebuild.
        Dim ProductVal As String
        If Not IsNothing(Product.SelectedItem) Then
            ProductVal = Product.SelectedItem.Text()
        End If
        'SWITCHING COMBO BOX FOR Product
        Product.Items.Clear()
        Product.Items.Add(ProductVal)
        Product.Items.Add(" ")
        strProduct = ""
        If IsNothing(Me.CompanyDropDownList.SelectedItem) = False Then
            objEasyAccess = CreateObject("EasyAccess.biz")
            ' Products are limited to the Incident module or a blank module, and to the chosen
            ' company, no company, or a group the logged-in agent belongs to. The trailing Group
            ' by Product is part of the criteria string, so each product should come back once.
            Recs = objEasyAccess.EAGet("Categorizations", "Product", "(EAModule = 'Incident' or EAModule = '' or EAModule is Null) And ((Company = '" & Replace(Me.CompanyDropDownList.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recs.EOF = False Then
                Recs.MoveFirst()
            End If
            Do Until Recs.EOF = True
                If IsDBNull(Recs.Fields("Product").Value) = False Then
                    ' Rows are sorted by product name, so any repeats are adjacent and comparing
                    ' with the previous value is enough to skip them.
                    If strProduct <> Recs.Fields("Product").Value Then
                        Product.Items.Add(Recs.Fields("Product").Value)
                    End If
                    strProduct = Recs.Fields("Product").Value
                End If
                Recs.MoveNext()
            Loop
            Recs.Close()
            objEasyAccess = Nothing
        End If
        If IsNothing(Me.CompanyDropDownList.SelectedItem) = False Then
            Dim ContactVal As String
            ' The previous contact is kept only when its text is not blank, then the list is
            ' rebuilt with that contact first and a blank entry second.
            If (IsNothing(Me.ContactID.SelectedItem) = False AndAlso Trim(Me.ContactID.SelectedItem.Text) <> "") Then
                ContactVal = (Me.ContactID.SelectedItem.Text())
            End If
            'SWITCHING COMBO BOX FOR Contact
            Me.ContactID.Items.Clear()
            Me.ContactID.Items.Add(ContactVal)
            Me.ContactID.Items.Add(" ")
            ' strProduct is reused here to hold the previous contact ID for the same
            ' adjacent-duplicate check, which relies on the ContactID ascending order.
            strProduct = ""
            objEasyAccess = CreateObject("EasyAccess.biz")
            ' Contacts are matched on the selected company name only, with single quotes doubled
            ' as in the other lookups.
            Recs = objEasyAccess.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Me.CompanyDropDownList.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Recs.EOF = False Then
                Recs.MoveFirst()
            End If
            Do Until Recs.EOF = True
                If IsDBNull(Recs.Fields("ContactID").Value) = False Then
                    If strProduct <> Recs.Fields("ContactID").Value Then
                        Me.ContactID.Items.Add(Recs.Fields("ContactID").Value)
                    End If
                    strProduct = Recs.Fields("ContactID").Value
                End If
                Recs.MoveNext()
            Loop
            Recs.Close()
            objEasyAccess = Nothing
        End If
        ' Focus moves to the business unit list, the first list rebuilt by the cascade.
        SetFocus(Me.BusinessUnit)
' When trapping is on, any error jumps here and the method ends without changing anything further,
' leaving the lists as far as they were rebuilt.
ERROR_HANDLER:
    End Sub
#End Region
End Class
