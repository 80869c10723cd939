Imports System.Web.UI

Partial Public Class Software
    Inherits System.Web.UI.Page

#Region "Declarations"
#End Region

#Region "VIEW Click"
    ''' <summary>
    ''' Runs when ViewSite is clicked. After a read check on the Contact module, it stores the
    ''' chosen site as search criteria and, when the site is found, as the locked site ID. It then
    ''' calls SaveDirtyData and opens Site.aspx.
    ''' </summary>
    Private Sub ViewSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSite.Click
        ' With Tracing set to "False", errors jump to ErrorHandler and are shown as a message box;
        ' any other value lets them propagate to ASP.NET.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim EasyAccess
        Dim l_SiteID As Long
        Dim l_SiteName As String

        ' The login ID has its single quotes doubled before the check, as every value placed in a
        ' query string here does. On failure a localized VBScript MsgBox is written into
        ' ErrorMessage and nothing in Session changes.
        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & _
                            " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Dim rs As New ADODB.Recordset

        ' A single space is the list's blank entry. Any other choice stores a LIKE pattern for the
        ' Site page, e.g. O'Hara becomes SiteName Like '%O''Hara%', and then the ID is looked up
        ' by exact name.
        If SoftwareSite.SelectedItem.Text <> " " Then
            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(SoftwareSite.SelectedItem.Text, "'", "''") & "%'")
            l_SiteName = SoftwareSite.SelectedItem.Text
            EasyAccess = CreateObject("EasyAccess.biz")
    		' The exact-name query returns at most 9999 rows sorted by name, and only the first
    		' row is read, so if several sites share the name the first one returned wins.
    		rs = EasyAccess.EAGet("Site", "SiteID", "SiteName = '" & Replace(l_SiteName, "'", "''") & "'", 9999, "SiteName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' When no site matches, RecordLockSiteID keeps whatever value it already had.
            If Not rs.EOF Then
                rs.MoveFirst()
                l_SiteID = rs.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", l_SiteID)
            End If
            rs.Close()
            EasyAccess = Nothing
        Else
            ' A blank choice removes both keys, so Site.aspx receives neither criteria nor a
            ' locked site.
            Session.Remove("SiteSearchCriteria")
            Session.Remove("RecordLockSiteID")
        End If

        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)

		' SaveDirtyData must run before the redirect, because Response.Redirect ends the request
		' and nothing after it runs.
		SaveDirtyData()

        Response.Redirect("Site.aspx")

    ' No Exit Sub precedes this label; normal flow never falls through to it, because the redirect
    ' above does not return.
    ErrorHandler:

        ' Response.Redirect ends the request by raising ThreadAbortException, which On Error also
        ' catches, so that case is skipped rather than shown. Other errors go into a MsgBox:
        ' double quotes are doubled and CR/LF become spaces so the text stays a valid one-line
        ' VBScript string, e.g. Bad "x" becomes Bad ""x"".
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Follows the same flow as ViewSite_Click for organizations, using OrganizationSearchCriteria,
    ''' RecordLockOrganizationID and OrganizationInitialLoad, and ends on Organization.aspx.
    ''' </summary>
    Private Sub ViewOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewOrganization.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim EasyAccess
        Dim l_OrganizationID As Long
        Dim l_OrganizationName As String

        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & _
                            " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Dim rs As New ADODB.Recordset

        ' Unlike the site handler, a blank choice here removes nothing, so any earlier
        ' organization criteria and lock ID stay in Session.
        If Organization.SelectedItem.Text <> " " Then
            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")
            l_OrganizationName = Organization.SelectedItem.Text
            EasyAccess = CreateObject("EasyAccess.biz")
            ' Only the first of up to 9999 rows with this exact name is used; with no match the
            ' lock ID is left unchanged.
            rs = EasyAccess.EAGet("Organization", "OrganizationID", "OrganizationName = '" & Replace(l_OrganizationName, "'", "''") & "'", 9999, "OrganizationName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                l_OrganizationID = rs.Fields("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", l_OrganizationID)
            End If
            rs.Close()
            EasyAccess = Nothing
        End If

        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)

		SaveDirtyData()

        Response.Redirect("Organization.aspx")

        Exit Sub

ErrorHandler:

        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Department counterpart of ViewOrganization_Click: the same permission check, exact-name
    ''' lookup and redirect, ending on Department.aspx.
    ''' </summary>
    Private Sub ViewDepartment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewDepartment.Click
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim l_DepartmentID As Long
        Dim l_DepartmentName As String
        Dim EasyAccess

        If Not CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session.Item("Language") & _
                            " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Dim rs As New ADODB.Recordset

        ' As with organizations, a blank choice leaves the department keys in Session untouched.
        If Department.SelectedItem.Text <> " " Then
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")
            l_DepartmentName = Department.SelectedItem.Text
            EasyAccess = CreateObject("EasyAccess.biz")
            rs = EasyAccess.EAGet("Department", "DepartmentID", "DepartmentName = '" & Replace(l_DepartmentName, "'", "''") & "'", 9999, "DepartmentName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                l_DepartmentID = rs.Fields("DepartmentID").Value
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", l_DepartmentID)
            End If
            rs.Close()
            EasyAccess = Nothing
        End If

        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)

		SaveDirtyData()

        Response.Redirect("Department.aspx")

        Exit Sub

ErrorHandler:

        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

#End Region

End Class
