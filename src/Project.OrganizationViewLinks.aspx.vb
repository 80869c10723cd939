Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Opens the business unit page for the selected business unit. It checks the Contact Read
    ''' right, builds an exact-match filter from the chosen company and business unit, and looks up
    ''' the first matching ID. It stores that ID and a Like search for the target page in the
    ''' session, then saves dirty data and redirects.
    ''' </summary>
    Private Sub ViewBusinessUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewBusinessUnit.Click

        Dim BusinessUnitID As Long
        Dim EASearch As Object
        Dim rsTemp As ADODB.Recordset
        Dim SearchCriteria As String

        'Redirect for view business unit
        If Session("Tracing") = "False" Then On Error GoTo RedirectError
        ' The Contact module's Read right is checked, not the Project right, because the target
        ' pages belong to that module.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' This Recordset is replaced by the one EAGet returns.
        rsTemp = New ADODB.Recordset
        ' Only the single-space placeholder counts as no selection here. An entry whose text is ""
        ' still goes into the search branch.
        If Not BusinessUnit.SelectedItem.Text = " " Then

            Session.Remove("BusinessUnitSearchCriteria")
            ' The target page gets a Like search, while the lookup here uses exact names. For
            ' example, "North" gives "BusinessUnitName Like '%North%'".
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

            'Create the search expression
            If Not Trim(Company.SelectedItem.Text) = "" Then
                SearchCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                ' The length check decides whether an " and " joiner is needed. Company "C1" and
                ' unit "B1" give " CompanyName = 'C1' and BusinessUnitName = 'B1'".
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            EASearch = CreateObject("EasyAccess.biz")
            ' Rows are sorted by name, and only the first row's ID is used below.
            rsTemp = EASearch.EAGet("BusinessUnit", "BusinessUnitID", SearchCriteria, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASearch = Nothing

            'Move to the default record
            If Not rsTemp.EOF Then
                ' When nothing matches, the RecordLockBusinessUnitID already in the session is
                ' left unchanged.
                rsTemp.MoveFirst()
                BusinessUnitID = rsTemp.Fields("BusinessUnitID").Value
                'Store the current record to lock globally
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", BusinessUnitID)
            End If

            rsTemp.Close()
        Else
            ' With the placeholder selected, both keys are removed so the target page opens with
            ' no record or search.
            Session.Remove("BusinessUnitSearchCriteria")
            Session.Remove("RecordLockBusinessUnitID")
        End If

        Session.Remove("BusinessUnitInitialLoad")
        ' InitialLoad is set to "False" for the target page.
        Session.Add("BusinessUnitInitialLoad", "False")

        ' Unsaved edits on this page are stored before leaving. Page_Load calls RestoreDirtyData
        ' on the next first request.
        SaveDirtyData()
        ' Response.Redirect ends the request by raising a ThreadAbortException. When errors are
        ' trapped, that exception lands on RedirectError.
        Response.Redirect("BusinessUnit.aspx")
RedirectError:
        ' The redirect's thread abort is skipped. Quotes in the description are doubled and line
        ' breaks turned into spaces, so the text stays a single VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Opens the site page for the selected site. It works like ViewBusinessUnit_Click but adds the
    ''' site name to the exact-match filter.
    ''' </summary>
    Private Sub ViewSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSite.Click

        Dim EASearch As Object
        Dim rsTemp As ADODB.Recordset
        Dim SiteID As Long
        Dim SearchCriteria As String
        Dim SelectedSite As String

        'Redirect for view site
        If Session("Tracing") = "False" Then On Error GoTo RedirectError
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rsTemp = New ADODB.Recordset
        ' As in ViewBusinessUnit_Click, only the single-space placeholder means no site chosen.
        If Not SiteDropDown.SelectedItem.Text = " " Then

            'Create the search expression
            If Not Trim(Company.SelectedItem.Text) = "" Then
                SearchCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(SiteDropDown.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("SiteSearchCriteria")
            ' For example, site "HQ" gives "SiteName Like '%HQ%'" for the site page.
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "%'")

            'Retrieve the Site name of the changed dropdown
            SelectedSite = SiteDropDown.SelectedItem.Text

            EASearch = CreateObject("EasyAccess.biz")
            ' The ID of the first site by name is taken from the matches.
            rsTemp = EASearch.EAGet("Site", "SiteID", SearchCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASearch = Nothing

            If Not rsTemp.EOF Then
                rsTemp.MoveFirst()
                SiteID = rsTemp.Fields("SiteID").Value
                'Store the current record to lock globally
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", SiteID)
            End If

            rsTemp.Close()
        Else
            ' Clearing both keys makes the site page open with no record or search.
            Session.Remove("SiteSearchCriteria")
            Session.Remove("RecordLockSiteID")
        End If

        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", "False")

        SaveDirtyData()
        Response.Redirect("Site.aspx")
RedirectError:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Opens the organization page, filtering on company, business unit, site and organization.
    ''' </summary>
    Private Sub ViewOrganization_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewOrganization.Click

        Dim OrganizationID As Long
        Dim EASearch As Object
        Dim rsTemp As ADODB.Recordset
        Dim SearchCriteria As String
        Dim SelectedOrganization As String

        'Redirect for view organization
        If Session("Tracing") = "False" Then On Error GoTo RedirectError
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rsTemp = New ADODB.Recordset
        ' Trim treats both " " and "" as no selection. With no Else branch, the earlier search and
        ' lock keys stay in the session in that case.
        If Not Trim(Organization.SelectedItem.Text) = "" Then

            'Create the search expression
            If Not Trim(Company.SelectedItem.Text) = "" Then
                SearchCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(SiteDropDown.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(Organization.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("OrganizationSearchCriteria")
            ' The organization page gets a Like search on the chosen name.
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")

            SelectedOrganization = Organization.SelectedItem.Text
            EASearch = CreateObject("EasyAccess.biz")
            ' The first organization by name is used from the exact-match results.
            rsTemp = EASearch.EAGet("Organization", "OrganizationID", SearchCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASearch = Nothing

            If Not rsTemp.EOF Then
                rsTemp.MoveFirst()
                OrganizationID = rsTemp.Fields("OrganizationID").Value
                'Store the current record to lock globally
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", OrganizationID)
            End If

            ' The recordset is closed only after its ID has been read.
            rsTemp.Close()
        End If

        ' OrganizationInitialLoad is reset to "False" even when no organization was chosen.
        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", "False")

        SaveDirtyData()
        Response.Redirect("Organization.aspx")
RedirectError:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Opens the department page, filtering on all five levels. For example, company "C1" and
    ''' department "D1", with the other levels blank, give " CompanyName = 'C1' and DepartmentName =
    ''' 'D1'".
    ''' </summary>
    Private Sub ViewDepartment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewDepartment.Click

        Dim DepartmentID As Long
        Dim EASearch As Object
        Dim rsTemp As ADODB.Recordset
        Dim SearchCriteria As String
        Dim SelectedDepartment As String

        'Redirect for view department
        If Session("Tracing") = "False" Then On Error GoTo RedirectError
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        rsTemp = New ADODB.Recordset
        ' As with Organization, a blank or placeholder selection skips the lookup and leaves the
        ' previous session keys in place.
        If Not Trim(Department.SelectedItem.Text) = "" Then
            'Create the search expression
            If Not Trim(Company.SelectedItem.Text) = "" Then
                SearchCriteria = " CompanyName = '" & Replace(Company.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(SiteDropDown.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Not Trim(Organization.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
            If Not Trim(Department.SelectedItem.Text) = "" Then
                If Len(SearchCriteria) = 0 Then
                    ' The department name is the last and most specific term added to the filter.
                    SearchCriteria = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
            Session.Remove("DepartmentSearchCriteria")
            ' The department page gets a Like search on the chosen name.
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")

            SelectedDepartment = Department.SelectedItem.Text
            EASearch = CreateObject("EasyAccess.biz")
            ' Only the first matching department's ID is kept.
            rsTemp = EASearch.EAGet("Department", "DepartmentID", SearchCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EASearch = Nothing

            'Move to the default record
            If Not rsTemp.EOF Then
                rsTemp.MoveFirst()
                DepartmentID = rsTemp.Fields("DepartmentID").Value
                'Store the current record to lock globally
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", DepartmentID)
            End If

            ' The recordset is closed here; the search object was already released right after
            ' EAGet.
            rsTemp.Close()
        End If

        ' DepartmentInitialLoad is set to "False" before leaving for the department page.
        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", "False")

        SaveDirtyData()
        ' The redirect's thread abort ends the request here, so RedirectError shows nothing for
        ' it.
        Response.Redirect("Department.aspx")
RedirectError:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
