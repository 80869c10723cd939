' Fills the cascading Business Unit, Site, Organization and Department drop-downs of the
' impacted-areas form from the company and business unit the user has picked. Each handler builds
' a text filter from the current selections and asks a late-bound COM object, created with
' CreateObject, for one DataSet per list via EAGet, passing the session's login type, login ID and
' session ID. Each list is rebuilt from scratch with a blank first entry and the data rows
' appended after it. Choosing a company refills all four lower lists. Choosing a business unit
' refills only the three lists below it, so it relies on Company already holding a selection.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls

Partial Public Class IncidentImpactedAreas
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

	''' <summary>
	''' Runs when the company changes. A named company gives one CompanyName filter shared by all
	''' four queries. A blank company starts a filter that tightens at each level, so the Department
	''' query ends with the CompanyID, BusinessUnitID, SiteID and OrganizationID "0 or Null"
	''' conditions joined by "and".
	''' </summary>
	Private Sub Company_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Company.SelectedIndexChanged
        Dim lcWhere As String
        Dim lcResourceSet As System.Data.DataSet
        Dim lcCount As Integer = 0
        Dim oDataItem As System.Data.DataRow
        Dim oResource As Object
        Dim lcLoginID As String = ""

        ' Errors jump straight to EndPage only when tracing is the string "False". Otherwise they
        ' propagate, so a failure leaves any lists after the failing query as they were.
        If Session("Tracing") = "False" Then On Error GoTo EndPage

        ' A missing LoggedIn session value means the session expired, so the user is sent to the
        ' login page before any data is read.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' If Company has no selected item, lcWhere is never assigned.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                ' A blank company name matches rows with no company, stored either as ID 0 or as
                ' Null.
                lcWhere = "(CompanyID = 0 or CompanyID is Null) "
            Else
                ' Single quotes in the name are doubled so the name sits inside a quoted literal.
                ' For example, O'Neil becomes 'O''Neil'.
                lcWhere = "CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
        End If

        'Business Unit 
        BusinessUnit.Items.Clear()
        ' Item 0 is a blank placeholder with value 0, so the lists are never empty and a "no
        ' choice" entry always exists.
        BusinessUnit.Items.Add(" ")
        BusinessUnit.Items.Item(0).Text = " "
        BusinessUnit.Items.Item(0).Value = 0

        lcCount = 0

        ' A new COM object is created for each query and released by setting it to Nothing after
        ' its rows are read.
        oResource = CreateObject("BizClass.NET")
        lcResourceSet = oResource.EAGet("BusinessUnit", "BusinessUnitID, BusinessUnitName", lcWhere, 9999, "BusinessUnitName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
        ' lcCount holds the index of the last item appended. Rows with a Null name are skipped
        ' without advancing it. For example, rows (Null, "North") leave lcCount at 1, and item 1
        ' gets "North" and its ID.
        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("BusinessUnitName")) Then
                lcCount = lcCount + 1
                'Add Resource
                BusinessUnit.Items.Add(oDataItem("BusinessUnitName").ToString())
                ' Add(string) puts the name in as both text. The indexed assignments that follow
                ' then set the value to the row's ID.
                BusinessUnit.Items.Item(lcCount).Text = oDataItem("BusinessUnitName").ToString()
                BusinessUnit.Items.Item(lcCount).Value = oDataItem("BusinessUnitID").ToString()

            End If
        Next oDataItem
        ' The DataSet is disposed before lcResourceSet is reused for the next query.
        lcResourceSet.Dispose()
        oResource = Nothing

        ' This narrowing applies only when the company is blank, so Sites are limited to rows
        ' without a business unit.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                lcWhere = lcWhere & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
            End If
        End If

        'Site
        ImpactedAreaSite.Items.Clear()
        ' Same layout as the Business Unit list: a blank item 0 with value 0, then one item per
        ' named row.
        ImpactedAreaSite.Items.Add(" ")
        ImpactedAreaSite.Items.Item(0).Text = " "
        ImpactedAreaSite.Items.Item(0).Value = 0

        lcCount = 0

        oResource = CreateObject("BizClass.NET")
        lcResourceSet = oResource.EAGet("Site", "SiteID, SiteName", lcWhere, 9999, "SiteName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("SiteName")) Then
                lcCount = lcCount + 1
                'Add Item
                ImpactedAreaSite.Items.Add(oDataItem("SiteName").ToString())
                ImpactedAreaSite.Items.Item(lcCount).Text = oDataItem("SiteName").ToString()
                ImpactedAreaSite.Items.Item(lcCount).Value = oDataItem("SiteID").ToString()
            End If
        Next oDataItem
        lcResourceSet.Dispose()
        oResource = Nothing

        If ImpactedAreaSite.Items.Count < 1 Then
            ImpactedAreaSite.Items.Add(New ListItem(" ", 0))
        End If

        ' For a blank company, Organizations are also limited to rows without a site.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                lcWhere = lcWhere & " and (SiteID = 0 or SiteID is Null) "
            End If
        End If

        'Organization
        Organization.Items.Clear()
        ' Organization items carry the OrganizationID as their value, and Department items below
        ' do the same.
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "
        Organization.Items.Item(0).Value = 0

        lcCount = 0

        oResource = CreateObject("BizClass.NET")
        lcResourceSet = oResource.EAGet("Organization", "OrganizationID, OrganizationName", lcWhere, 9999, "OrganizationName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("OrganizationName")) Then
                lcCount = lcCount + 1
                'Add Item
                Organization.Items.Add(oDataItem("OrganizationName").ToString())
                Organization.Items.Item(lcCount).Text = oDataItem("OrganizationName").ToString()
                Organization.Items.Item(lcCount).Value = oDataItem("OrganizationID").ToString()
            End If
        Next oDataItem
        lcResourceSet.Dispose()
        oResource = Nothing

        If Organization.Items.Count < 1 Then
            Organization.Items.Add(New ListItem(" ", 0))
        End If

        ' This last condition makes the Department query, for a blank company, require every
        ' parent ID to be 0 or Null.
        If Not IsNothing(Company.SelectedItem) Then
            If Trim(Company.SelectedItem.Text) = "" Then
                lcWhere = lcWhere & " and (OrganizationID = 0 or OrganizationID is Null) "
            End If
        End If

        'Department
        Department.Items.Clear()
        ' Departments are the final level, so lcWhere is not extended after this query.
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "
        Department.Items.Item(0).Value = 0

        lcCount = 0

        oResource = CreateObject("BizClass.NET")
        lcResourceSet = oResource.EAGet("Department", "DepartmentID, DepartmentName", lcWhere, 9999, "DepartmentName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("DepartmentName")) Then
                lcCount = lcCount + 1
                'Add Item
                Department.Items.Add(oDataItem("DepartmentName").ToString())
                Department.Items.Item(lcCount).Text = oDataItem("DepartmentName").ToString()
                Department.Items.Item(lcCount).Value = oDataItem("DepartmentID").ToString()
            End If
        Next oDataItem
        lcResourceSet.Dispose()
        oResource = Nothing

' The error handler lands here, leaving the remaining lists untouched.
EndPage:
	End Sub

	''' <summary>
	''' Runs when the business unit changes and refills Site, Organization and Department using both
	''' the company and the business unit. Business Unit itself is left alone, and nothing is
	''' filtered by Site or Organization.
	''' </summary>
	Private Sub BusinessUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BusinessUnit.SelectedIndexChanged
        Dim lcResourceSet As System.Data.DataSet
        Dim lcCount As Integer = 0
        Dim oDataItem As System.Data.DataRow
        Dim oResource As Object
        Dim lcWhere As String
        Dim lcBusinessUnit As String
        Dim lcCompany As String

        ' Uses the same tracing switch as the company handler, so errors end the handler quietly
        ' only when tracing is "False".
        If Session("Tracing") = "False" Then On Error GoTo EndPage

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Get the User Selected BusinessUnit
        lcBusinessUnit = BusinessUnit.SelectedItem.Text

        'Get the User Selected Company
        lcCompany = Company.SelectedItem.Text

        'Clear Drop Down
        ImpactedAreaSite.Items.Clear()
        ImpactedAreaSite.Items.Add(" ")
        ImpactedAreaSite.Items.Item(0).Text = " "

        'Organization
        Organization.Items.Clear()
        Organization.Items.Add(" ")
        Organization.Items.Item(0).Text = " "

        'Department
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items.Item(0).Text = " "

        'Set the Where to select the Site Data
        If Trim(Company.SelectedItem.Text) = "" Then
            ' A blank company again matches rows whose CompanyID is 0 or Null. Unlike the company
            ' handler, no parent-ID conditions are added here.
            lcWhere = " (CompanyID = 0 or CompanyID is Null) "
        Else
            lcWhere = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank business unit adds no condition, so all Sites, Organizations and Departments of
        ' the company are listed.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            lcWhere = lcWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        lcCount = 0

        oResource = CreateObject("BizClass.NET")
        ' Only SiteName is requested, so Site items keep just their text, and an item's Value
        ' reads back as its name.
        lcResourceSet = oResource.EAGet("Site", "SiteName", lcWhere, 9999, "SiteName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)

        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("SiteName")) Then
                lcCount = lcCount + 1
                ' Site items are appended after the blank placeholder at index 0, with lcCount
                ' tracking the index of the newest item.
                ImpactedAreaSite.Items.Add(oDataItem("SiteName").ToString())
                ImpactedAreaSite.Items.Item(lcCount).Text = oDataItem("SiteName").ToString()
            End If
        Next oDataItem
        lcResourceSet.Dispose()
        oResource = Nothing

        'Organization
        lcCount = 0

        ' Organization and Department reuse the same lcWhere as Site, so all three are filtered by
        ' company and business unit alone.
        oResource = CreateObject("BizClass.NET")
        lcResourceSet = oResource.EAGet("Organization", "OrganizationID, OrganizationName", lcWhere, 9999, "OrganizationName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("OrganizationName")) Then
                lcCount = lcCount + 1
                'Add Resource
                Organization.Items.Add(oDataItem("OrganizationName").ToString())
                Organization.Items.Item(lcCount).Text = oDataItem("OrganizationName").ToString()
                Organization.Items.Item(lcCount).Value = oDataItem("OrganizationID").ToString()
            End If
        Next oDataItem
        lcResourceSet.Dispose()
        oResource = Nothing

        ' Department
        lcCount = 0

        oResource = CreateObject("BizClass.NET")
        ' Department items get IDs as values, matching the Organization list above.
        lcResourceSet = oResource.EAGet("Department", "DepartmentID, DepartmentName", lcWhere, 9999, "DepartmentName Asc", _
                    Session("LoginType"), _
                    Session("LoginID"), _
                    Session.SessionID)
        For Each oDataItem In lcResourceSet.Tables(0).Rows
            If Not IsDBNull(oDataItem("DepartmentName")) Then
                lcCount = lcCount + 1
                'Add Department
                Department.Items.Add(oDataItem("DepartmentName").ToString())
                Department.Items.Item(lcCount).Text = oDataItem("DepartmentName").ToString()
                Department.Items.Item(lcCount).Value = oDataItem("DepartmentID").ToString()
            End If
        Next oDataItem
        lcResourceSet.Dispose()
        oResource = Nothing

' Both the normal path and the error path finish here with no further work.
EndPage:

	End Sub

End Class
