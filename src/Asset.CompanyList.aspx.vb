' Rebuilds the dependent dropdowns whenever the company selection changes: business units, sites,
' organizations and departments, then the assignee list. Each list is filled through its own
' late-bound EasyAccess.biz object whose EAGet call returns an ADODB recordset. A single
' WhereClause is built from the selected company and reused for every level. When the company is
' blank, the clause grows at each step so that deeper lists only show rows with no parent set at
' any level above. Every list begins with a blank item valued 0, so fetched rows occupy indexes
' from 1.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports System
Partial Public Class Asset
    Inherits System.Web.UI.Page

    Private Sub Company_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        ' When Session Tracing is exactly "False", any runtime error jumps to the label at the
        ' end, which skips the remaining lists and the focus call; otherwise errors propagate to
        ' the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo PopulateBusinessErr
        End If
        ' A missing LoggedIn value means the session has expired; Redirect with a single argument
        ' ends the request, so nothing below runs.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim rs As New ADODB.Recordset
        Dim CountRecords, MyBiz As Object
        Dim WhereClause, SavingAssignedTo, ContactID As String
        CountRecords = 0
        ContactID = ""
        ' A blank company name selects rows with no company, while any other name is matched
        ' literally with single quotes doubled, so O'Neil becomes 'O''Neil'.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                WhereClause = "(CompanyID = 0 or CompanyID is Null) "
            Else
                WhereClause = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        ' Clearing first and re-adding the blank placeholder at index 0 keeps the list from mixing
        ' rows from the previous company.
        BusinessUnit.Items.Clear()
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items.Item(0).Text = " "
        BusinessUnit.Items.Item(0).Value = 0
        CountRecords = 0
        MyBiz = CreateObject("EasyAccess.biz")
        ' Table, column list, filter and sort order are passed along with the caller's login type,
        ' login ID and session ID.
        rs = MyBiz.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", WhereClause, 9999, "BusinessUnitName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                ' Rows with a null name are skipped without advancing CountRecords, so the counter
                ' always equals the index of the item just added; the first non-null row lands at
                ' index 1, after the placeholder.
                If Not IsDBNull(rs.Fields("BusinessUnitName").Value) Then
                    CountRecords = CountRecords + 1
                    BusinessUnit.Items.Add(rs.Fields("BusinessUnitName").Value)
                    BusinessUnit.Items.Item(CInt(CountRecords)).Text = rs.Fields("BusinessUnitName").Value
                    BusinessUnit.Items.Item(CInt(CountRecords)).Value = rs.Fields("BusinessUnitID").Value
                End If
                rs.MoveNext()
            Loop
        Else
        End If
        rs.Close()
        MyBiz = Nothing

        ' For a blank company, the site filter becomes "(CompanyID = 0 or CompanyID is Null) and
        ' (BusinessUnitID = 0 or BusinessUnitID is Null)".
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                WhereClause = WhereClause & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If
        AssetSite.Items.Clear()
        AssetSite.Items.Add(" ")
        AssetSite.Items.Item(0).Text = " "
        AssetSite.Items.Item(0).Value = 0
        CountRecords = 0
        ' Each level creates a fresh business object and closes its recordset before the next
        ' query starts.
        MyBiz = CreateObject("EasyAccess.biz")
        rs = MyBiz.EAGet("Site", "SiteID, SiteName", WhereClause, 9999, "SiteName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("SiteName").Value) Then
                    CountRecords = CountRecords + 1
                    AssetSite.Items.Add(rs.Fields("SiteName").Value)
                    AssetSite.Items.Item(CInt(CountRecords)).Text = rs.Fields("SiteName").Value
                    AssetSite.Items.Item(CInt(CountRecords)).Value = rs.Fields("SiteID").Value
                End If
                rs.MoveNext()
            Loop
        Else
        End If
        rs.Close()
        MyBiz = Nothing
        If AssetSite.Items.Count < 1 Then
            AssetSite.Items.Add(New ListItem(" ", 0))
        End If

        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                ' Conditions accumulate, so for a blank company, organizations must also lack a
                ' site, and departments must lack all three parents.
                WhereClause = WhereClause & " and (SiteID = 0 or SiteID is Null) "
            End If
        End If
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0
        CountRecords = 0
        MyBiz = CreateObject("EasyAccess.biz")
        rs = MyBiz.EAGet("Organization", "OrganizationID, OrganizationName", WhereClause, 9999, "OrganizationName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("OrganizationName").Value) Then
                    CountRecords = CountRecords + 1
                    Organization.Items.Add(rs.Fields("OrganizationName").Value)
                    Organization.Items.Item(CInt(CountRecords)).Text = rs.Fields("OrganizationName").Value
                    Organization.Items.Item(CInt(CountRecords)).Value = rs.Fields("OrganizationID").Value
                End If
                rs.MoveNext()
            Loop
        Else
        End If
        rs.Close()
        MyBiz = Nothing
        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                WhereClause = WhereClause & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "
        Department.Items.Item(0).Value = 0
        CountRecords = 0
        MyBiz = CreateObject("EasyAccess.biz")
        rs = MyBiz.EAGet("Department", "DepartmentID, DepartmentName", WhereClause, 9999, "DepartmentName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("DepartmentName").Value) Then
                    CountRecords = CountRecords + 1
                    Department.Items.Add(rs.Fields("DepartmentName").Value)
                    Department.Items.Item(CInt(CountRecords)).Text = rs.Fields("DepartmentName").Value
                    Department.Items.Item(CInt(CountRecords)).Value = rs.Fields("DepartmentID").Value
                End If
                rs.MoveNext()
            Loop
        Else
        End If
        rs.Close()
        MyBiz = Nothing

        '' AssignedTo
        If Not IsNothing(Company.SelectedItem) Then
            ' The current assignee text is kept and re-added first so the user's choice survives
            ' the rebuild; a blank entry follows it.
            If Not IsNothing(AssignedTo.SelectedItem) Then
                If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                    SavingAssignedTo = AssignedTo.SelectedItem.Text
                End If
            End If
            AssignedTo.Items.Clear()
            If Trim(SavingAssignedTo) <> "" Then
                AssignedTo.Items.Add(SavingAssignedTo)
            End If
            AssignedTo.Items.Add("")
            MyBiz = CreateObject("EasyAccess.biz")
            ' Contacts are filtered only by company name, not by the accumulated WhereClause, and
            ' sorted by ContactID so that duplicates arrive next to each other.
            rs = MyBiz.EAGet("Contact", "ContactID", "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'", 9999, "ContactID Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("ContactID").Value) Then
                    ' Only the previous row is compared, which removes repeats because of the
                    ' ordering; a contact matching the kept assignee is skipped.
                    If ContactID <> rs.Fields("ContactID").Value AndAlso CType(rs.Fields("ContactID").Value, String) <> SavingAssignedTo Then
                        AssignedTo.Items.Add(rs.Fields("ContactID").Value)
                    End If
                    ' The last non-null ID is remembered even when it was not added, so the next
                    ' row is compared against it.
                    ContactID = rs.Fields("ContactID").Value
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            MyBiz = Nothing
        End If
        ' Moves the cursor to the business unit list, the first one rebuilt above.
        SetFocus(BusinessUnit)
' The error jump lands here and the handler ends, leaving any lists not yet rebuilt as they were.
PopulateBusinessErr:
    End Sub

End Class
