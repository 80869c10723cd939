' Rebuilds the page's dependent dropdowns whenever the selected company changes, reading each list
' through the EasyAccess.biz COM object's EAGet call, which returns an ADODB recordset. A blank
' company reloads business units, sites, organizations and departments that have no parent
' assigned. A named company loads its own business units and company-level sites, then resets
' organization and department to a single blank entry. In both cases the Tier1 product list and
' the AssignedTo contact list are then reloaded for the company, each keeping its previous
' selection text as its first entry, and focus moves to BusinessUnit.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Text.ASCIIEncoding
Imports System.Convert
Imports System.Web.Caching
Imports FreeTextBoxControls
Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb
Imports System.IO.Path
Imports System.Runtime.InteropServices

Partial Public Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on the Company list's SelectedIndexChanged event and fills BusinessUnit, SoftwareSite,
    ''' Organization, Department, Tier1 and AssignedTo in that order; every EAGet call also passes
    ''' the session's LoginType, LoginID and SessionID.
    ''' </summary>
    Private Sub Company_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Company.SelectedIndexChanged
        ' Errors are trapped only when the Tracing session value is the string "False"; any
        ' failure then jumps to NextStep, leaving whichever lists were already rebuilt in their
        ' partial state.
        If Session("Tracing") = "False" Then On Error GoTo NextStep

        ' A missing LoggedIn session value means the session expired, so the user is sent to the
        ' login page before any lookup runs.
        If IsNothing(Session("LoggedIn")) Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim OpenValue As String
        Dim lookupRows As New ADODB.Recordset
        Dim bizObject As Object, itemIndex As Object
        ' itemIndex holds the position of the last item added so its Text and Value can be set; it
        ' starts at 0 because the blank placeholder occupies index 0.
        itemIndex = 0
        OpenValue = ""

        ' Blank company branch: each list gets a " " placeholder with value 0, followed by records
        ' whose parent IDs are 0 or Null.
        If Not IsNothing(Company.SelectedItem) AndAlso Trim(Company.SelectedItem.Text) = "" Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            itemIndex = 0
            bizObject = CreateObject("EasyAccess.biz")
            lookupRows = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyID = 0 or CompanyID Is Null", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then
                lookupRows.MoveFirst()
                Do While Not lookupRows.EOF
                    ' Rows with a Null name are skipped and itemIndex advances only when an item
                    ' is added, so it stays equal to Items.Count - 1; for names A, Null, B the
                    ' items land at indexes 1 and 2.
                    If Not IsDBNull(lookupRows.Fields("BusinessUnitName").Value) Then
                        itemIndex = itemIndex + 1
                        BusinessUnit.Items.Add(lookupRows.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(itemIndex).Text = lookupRows.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(itemIndex).Value = lookupRows.Fields("BusinessUnitID").Value
                    End If
                    lookupRows.MoveNext()
                Loop
            End If
            lookupRows.Close()
            bizObject = Nothing
            SoftwareSite.Items.Clear()
            SoftwareSite.Items.Add(" ")
            SoftwareSite.Items(0).Text = " "
            SoftwareSite.Items(0).Value = 0
            itemIndex = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Sites are unassigned only when both BusinessUnitID and CompanyID are 0 or Null.
            lookupRows = bizObject.EAGet("Site", "SiteID, SiteName", "(BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then
                lookupRows.MoveFirst()
                Do While Not lookupRows.EOF
                    If Not IsDBNull(lookupRows.Fields("SiteName").Value) Then
                        itemIndex = itemIndex + 1
                        SoftwareSite.Items.Add(lookupRows.Fields("SiteName").Value)
                        SoftwareSite.Items(itemIndex).Text = lookupRows.Fields("SiteName").Value
                        SoftwareSite.Items(itemIndex).Value = lookupRows.Fields("SiteID").Value
                    End If
                    lookupRows.MoveNext()
                Loop
            End If
            lookupRows.Close()
            bizObject = Nothing
            If SoftwareSite.Items.Count < 1 Then
                SoftwareSite.Items.Add(New ListItem(" ", 0))
            End If
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            itemIndex = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Organizations must also have no SiteID, adding one more parent level to the same
            ' 0-or-Null pattern.
            lookupRows = bizObject.EAGet("Organization", "OrganizationID, OrganizationName", "(SiteID = 0 or SiteID Is Null) And (BusinessUnitID = 0 or BusinessUnitID Is Null) and (CompanyID = 0 or CompanyID Is Null)", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then
                lookupRows.MoveFirst()
                Do While Not lookupRows.EOF
                    If Not IsDBNull(lookupRows.Fields("OrganizationName").Value) Then
                        itemIndex = itemIndex + 1
                        Organization.Items.Add(lookupRows.Fields("OrganizationName").Value)
                        Organization.Items(itemIndex).Text = lookupRows.Fields("OrganizationName").Value
                        Organization.Items(itemIndex).Value = lookupRows.Fields("OrganizationID").Value
                    End If
                    lookupRows.MoveNext()
                Loop
            End If
            lookupRows.Close()
            bizObject = Nothing
            If Organization.Items.Count < 1 Then
                Organization.Items.Add(New ListItem(" ", 0))
            End If
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
            itemIndex = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Departments are checked against all four parent levels: company, business unit, site
            ' and organization.
            lookupRows = bizObject.EAGet("Department", "DepartmentID, DepartmentName", "(CompanyID = 0 or CompanyID Is Null) and (BusinessUnitID = 0 or BusinessUnitID Is Null) and (SiteID = 0 or SiteID Is Null) and (OrganizationID = 0 or OrganizationID Is Null)", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then
                lookupRows.MoveFirst()
                Do While Not lookupRows.EOF
                    If Not IsDBNull(lookupRows.Fields("DepartmentName").Value) Then
                        itemIndex = itemIndex + 1
                        Department.Items.Add(lookupRows.Fields("DepartmentName").Value)
                        Department.Items(itemIndex).Text = lookupRows.Fields("DepartmentName").Value
                        Department.Items(itemIndex).Value = lookupRows.Fields("DepartmentID").Value
                    End If
                    lookupRows.MoveNext()
                Loop
            End If
            lookupRows.Close()
            bizObject = Nothing
            If Department.Items.Count < 1 Then
                Department.Items.Add(New ListItem(" ", 0))
            End If
        End If
        ' Named company branch; an item with non-blank text but an empty Value matches neither
        ' branch, so these four lists keep their contents.
        If Not IsNothing(Company.SelectedItem) AndAlso Trim(Company.SelectedItem.Text) <> "" AndAlso Company.SelectedItem.Value <> "" Then
            BusinessUnit.Items.Clear()
            BusinessUnit.Items.Add(" ")
            BusinessUnit.Items(0).Text = " "
            BusinessUnit.Items(0).Value = 0
            itemIndex = 0
            bizObject = CreateObject("EasyAccess.biz")
            ' Business units are matched by company name rather than ID; single quotes are doubled
            ' so a name like O'Neil becomes O''Neil inside the SQL literal.
            lookupRows = bizObject.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", "CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "'", 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then
                lookupRows.MoveFirst()
                Do While Not lookupRows.EOF
                    If Not IsDBNull(lookupRows.Fields("BusinessUnitName").Value) Then
                        itemIndex = itemIndex + 1
                        BusinessUnit.Items.Add(lookupRows.Fields("BusinessUnitName").Value)
                        BusinessUnit.Items(itemIndex).Text = lookupRows.Fields("BusinessUnitName").Value
                        BusinessUnit.Items(itemIndex).Value = lookupRows.Fields("BusinessUnitID").Value
                    End If
                    lookupRows.MoveNext()
                Loop
            End If
            lookupRows.Close()
            bizObject = Nothing
            SoftwareSite.Items.Clear()
            ' The site placeholder here has empty text and an empty value, unlike the " "/0
            ' placeholder used in the blank-company branch.
            SoftwareSite.Items.Add(New ListItem("", ""))
            If Not IsNothing(Company.SelectedItem) AndAlso Trim(Company.SelectedItem.Text) <> "" Then
                bizObject = CreateObject("EasyAccess.biz")
                ' Only sites attached directly to the company are listed, those with no
                ' BusinessUnitID.
                lookupRows = bizObject.EAGet("Site", "SiteID, SiteName", "(CompanyName = '" & Replace(Trim(Company.SelectedItem.Text), "'", "''") & "') and (BusinessUnitID = 0 or BusinessUnitID Is Null)", 99999, "SiteName", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not lookupRows.EOF Then
                    Do While Not lookupRows.EOF
                        ' A row needs both a SiteName and a SiteID; because And evaluates both
                        ' sides, each field is read even when the first is Null.
                        If Not IsDBNull(lookupRows.Fields("SiteName").Value) And Not IsDBNull(lookupRows.Fields("SiteID").Value) Then
                            SoftwareSite.Items.Add(New ListItem(lookupRows.Fields("SiteName").Value, lookupRows.Fields("SiteID").Value))
                        End If
                        lookupRows.MoveNext()
                    Loop
                End If
                lookupRows.Close()
            End If
            ' Organization and Department are reduced to the blank placeholder because no
            ' organization or department lookup runs in this branch.
            Organization.Items.Clear()
            Organization.Items.Add(" ")
            Organization.Items(0).Text = " "
            Organization.Items(0).Value = 0
            Department.Items.Clear()
            Department.Items.Add(" ")
            Department.Items(0).Text = " "
            Department.Items(0).Value = 0
        End If
        ' Load Tier1 values depending on the company
        Dim CurrentValue As String
        ' The old selection text is kept as the first entry after the clear; CurrentValue stays
        ' Nothing when nothing was selected.
        If Not IsNothing(Tier1.SelectedItem) Then CurrentValue = Tier1.SelectedItem.Text
        Tier1.Items.Clear()
        Tier1.Items.Add(CurrentValue)
        Tier1.Items.Add(" ")
        ' OpenValue is reset so the first Product value is never compared with a value left over
        ' from earlier.
        OpenValue = ""
        If Not IsNothing(Company.SelectedItem) Then
            bizObject = CreateObject("EasyAccess.biz")
            ' A product qualifies if its module is Asset or blank, and its company is the selected
            ' one, blank, or the name of a group the logged-in agent belongs to; the filter text
            ' ends with a Group by Product clause.
            lookupRows = bizObject.EAGet("Categorizations", "Product", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) And (Company = '" & Replace(Company.SelectedItem.Text, "'", "''") & "' or (Company is NULL or Company = '') or (Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))) Group by Product", 9999, "Product Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then lookupRows.MoveFirst()
            Do While Not lookupRows.EOF
                If Not IsDBNull(lookupRows.Fields("Product").Value) Then
                    ' Rows arrive sorted by Product, so comparing with the previous value drops
                    ' consecutive repeats; for A, A, B the list gains A then B.
                    If Not OpenValue = lookupRows.Fields("Product").Value Then Tier1.Items.Add(lookupRows.Fields("Product").Value)
                    OpenValue = lookupRows.Fields("Product").Value
                End If
                lookupRows.MoveNext()
            Loop
            lookupRows.Close()
            bizObject = Nothing
        End If
        ' Load Assigned To (Contact) values depending on the company SelectedItem
        If Not IsNothing(Company.SelectedItem) Then
            Dim AssignedToCurrentValue As String
            ' The previous AssignedTo text is kept only when it is not blank; otherwise the first
            ' entry is added as Nothing.
            If Not IsNothing(AssignedTo.SelectedItem) AndAlso Trim(AssignedTo.SelectedItem.Text) <> "" Then AssignedToCurrentValue = AssignedTo.SelectedItem.Text
            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(AssignedToCurrentValue)
            AssignedTo.Items.Add(" ")
            bizObject = CreateObject("EasyAccess.biz")
            ' Contacts are matched by exact company name, and the ContactID values themselves
            ' become the list text.
            lookupRows = bizObject.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not lookupRows.EOF Then lookupRows.MoveFirst()
            Do While Not lookupRows.EOF
                If Not IsDBNull(lookupRows.Fields("ContactID").Value) Then
                    ' OpenValue is not reset before this loop, so the first ContactID is compared
                    ' with the last Product value; after that, consecutive equal IDs in the sorted
                    ' rows are added once.
                    If Not OpenValue = lookupRows.Fields("ContactID").Value Then AssignedTo.Items.Add(lookupRows.Fields("ContactID").Value)
                    OpenValue = lookupRows.Fields("ContactID").Value
                End If
                lookupRows.MoveNext()
            Loop
            lookupRows.Close()
            bizObject = Nothing
        End If
        ' Focus moves to BusinessUnit, the first list this handler refilled.
        SetFocus(BusinessUnit)

' Target of the error jump set at the top; the handler simply ends here.
NextStep:

    End Sub

End Class
