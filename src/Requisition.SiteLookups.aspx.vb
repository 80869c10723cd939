' Rebuilds the requisition page's dependent lookup lists and opens the business unit and site
' lookup pages. Each handler first builds a filter string from the current Company, BusinessUnit
' and Site selections. Changing the site refills Organization and Department, and changing the
' organization refills Department alone. The lookup buttons check read permission on "Contact" and
' store search text and the matching record ID in session. They then call SaveDirtyData and
' redirect to BusinessUnit.aspx or Site.aspx, so the filter must be read before any list is
' cleared.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web
Imports System.Math
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Color
Imports System.Linq
Imports System.Net.Mime.MediaTypeNames

Partial Public Class Requisition
    Inherits System.Web.UI.Page

    Private Sub SiteDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteDropDownList.SelectedIndexChanged
        ' Errors are trapped only when Tracing is "False". A trapped error jumps to the end label
        ' and the handler shows a message, possibly with the lists half rebuilt. Otherwise the
        ' error propagates.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Page_Load
        End If
        Dim X
        Dim DR As System.Data.DataRow
        Dim DS As System.Data.DataSet
        Dim MyComp As Object
        Dim criteria As String
        X = 0

        ' A blank company or business unit matches rows whose ID is 0 or null, not every row. For
        ' example, company O'Neil, a blank business unit and site North give " CompanyName =
        ' 'O''Neil'  and (BusinessUnitID = 0 or BusinessUnitID is Null)  and SiteName = 'North'".
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            criteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            criteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            criteria = criteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            criteria = criteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        ' A blank site adds no site condition here, so both lists are filtered by company and
        ' business unit only.
        If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
            criteria = criteria & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Load Organization dropdown
        Organization.Items.Clear()
        ' Item 0 is a blank placeholder with value 0, so X, counting rows added after it, is
        ' always the index of the item just added.
        Organization.Items.Add(" ")
        Organization.Items(0).Text = " "
        Organization.Items(0).Value = 0
        X = 0
        ' A new object is created for each query through its ProgID; EAGet receives the table, the
        ' column list, the filter, 9999, the sort order and the login details from session, and
        ' the rows are read from its first table.
        MyComp = CreateObject("BizClass.NET")
        DS = MyComp.EAGet("Organization", "OrganizationID, OrganizationName", criteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each DR In DS.Tables(0).Rows
            ' Rows with a null name are skipped without advancing X, so the index stays in step
            ' with the list.
            If Not IsDBNull(DR("OrganizationName")) Then
                X = X + 1
                Organization.Items.Add(DR("OrganizationName").ToString)
                Organization.Items(X).Text = DR("OrganizationName").ToString
                Organization.Items(X).Value = DR("OrganizationID").ToString
            End If
        Next
        DS.Dispose()
        MyComp = Nothing

        ' Load Department dropdown
        Department.Items.Clear()
        ' The placeholder here has an empty-string value, where the Organization list and the
        ' Organization handler's Department list use 0.
        Department.Items.Add(New ListItem("", ""))
        X = 0
        MyComp = CreateObject("BizClass.NET")
        DS = MyComp.EAGet("Department", "DepartmentID, DepartmentName", criteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each DR In DS.Tables(0).Rows
            If Not IsDBNull(DR("DepartmentName")) Then
                X = X + 1
                Department.Items.Add(DR("DepartmentName").ToString)
                Department.Items(X).Text = DR("DepartmentName").ToString
                Department.Items(X).Value = DR("DepartmentID").ToString
            End If
        Next
        DS.Dispose()
        MyComp = Nothing
        ' Focus moves to Organization, the next list in the chain.
        SetFocus(Organization)
Err_Page_Load:
        If Err.Number <> 0 Then
            ' The message becomes a client-side VBScript MsgBox written into the ErrorMessage
            ' label, titled from the session value MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""An error occurred while updating the organization and department lists."", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Page_Load
        End If
        ' Without a LoggedIn session value the user is sent to the login page with
        ' SessionTimeout=True.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim X
        Dim DR As System.Data.DataRow
        Dim DS As System.Data.DataSet
        Dim MyComp As Object
        Dim criteria
        X = 0

        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            criteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            criteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If
        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            criteria = criteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            criteria = criteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If
        ' Unlike the site handler, a blank site here limits departments to rows whose SiteID is 0
        ' or null.
        If Trim(SiteDropDownList.SelectedItem.Text) = "" Then
            criteria = criteria & " and (SiteID = 0 or SiteID is Null) "
        Else
            criteria = criteria & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If
        ' The selected organization is the last condition added, so departments are filtered by
        ' all four selections.
        If Trim(Organization.SelectedItem.Text) <> "" Then
            criteria = criteria & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        ' Load Department dropdown
        Department.Items.Clear()
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        X = 0
        MyComp = CreateObject("BizClass.NET")
        DS = MyComp.EAGet("Department", "DepartmentID, DepartmentName", criteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each DR In DS.Tables(0).Rows
            If Not IsDBNull(DR("DepartmentName")) Then
                X = X + 1
                Department.Items.Add(DR("DepartmentName").ToString)
                Department.Items(X).Text = DR("DepartmentName").ToString
                Department.Items(X).Value = DR("DepartmentID").ToString
            End If
        Next
        DS.Dispose()
        MyComp = Nothing
        ' Errors in this handler jump straight to the end label, and no message is shown.
        SetFocus(Department)
Err_Page_Load:
    End Sub

    Protected Sub BusinessUnitLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookup.Click
        Dim criteria As String
        If Session("Tracing") = "False" Then
            On Error GoTo Err_ItemAdd_Click
        End If
        Dim DS As System.Data.DataSet
        Dim MyComp As Object
        Dim DR As System.Data.DataRow
        Dim BusinessUnitID As Long
        ' Both lookups check read permission on "Contact" and leave the page untouched when it is
        ' denied.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The message text is read from Application state, keyed by the session language
            ' followed by the English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' With no business unit selected, no search text or ID is stored and the redirect still
        ' happens.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            Session.Remove("BusinessUnitSearchCriteria")
            ' The stored search text is a substring match. For example, "Main" becomes
            ' "BusinessUnitName Like '%Main%'", while the ID query below uses exact equality.
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")
            If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                criteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                ' criteria starts as Nothing, and Len gives 0 for it, so " and " is added only
                ' when a company condition already exists.
                If Len(criteria) = 0 Then
                    criteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    criteria = criteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
            MyComp = CreateObject("BizClass.NET")
            DS = MyComp.EAGet("BusinessUnit", "BusinessUnitID", criteria, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' When several rows match, the first in ascending name order is used. When none match,
            ' an earlier RecordLockBusinessUnitID stays in session.
            If DS.Tables(0).Rows.Count > 0 Then
                DR = DS.Tables(0).Rows(0)
                ' The ID comes back as text and is converted implicitly to Long.
                BusinessUnitID = DR("BusinessUnitID").ToString()
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", BusinessUnitID)
            End If
            DS.Dispose()
            MyComp = Nothing
        End If
        ' BusinessUnitInitialLoad is set to False before the page changes.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)
        SaveDirtyData()
        ' SaveDirtyData runs first so that it happens before the redirect ends this request.
        Response.Redirect("BusinessUnit.aspx")
Err_ItemAdd_Click:
        ' Response.Redirect ends the request by raising ThreadAbortException, and that case is
        ' excluded so a normal redirect shows no error.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""An error occurred while opening the business unit lookup."", vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub

    Protected Sub SiteLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteLookup.Click
        Dim criteria As String
        If Session("Tracing") = "False" Then
            On Error GoTo Err_ItemAdd_Click
        End If
        Dim DS As System.Data.DataSet
        Dim MyComp As Object
        Dim DR As System.Data.DataRow
        Dim SiteID As Long
        Dim SiteName As String
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The site lookup follows the same steps as the business unit lookup. Its filter chains
        ' company, business unit and site with exact matches.
        If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
            If Not Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
                criteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If
            If Not Trim(BusinessUnit.SelectedItem.Text) = "" Then
                If Len(criteria) = 0 Then
                    criteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    criteria = criteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
            If Not Trim(SiteDropDownList.SelectedItem.Text) = "" Then
                If Len(criteria) = 0 Then
                    criteria = "SiteName  = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    criteria = criteria & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
            Session.Remove("SiteSearchCriteria")
            ' For example, "North" is stored as "SiteName Like '%North%'".
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "%'")
            SiteName = SiteDropDownList.SelectedItem.Text
            MyComp = CreateObject("BizClass.NET")
            DS = MyComp.EAGet("Site", "SiteID", criteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' When several rows match, the first in ascending site name order is used. When none
            ' match, an earlier RecordLockSiteID stays in session.
            If DS.Tables(0).Rows.Count > 0 Then
                DR = DS.Tables(0).Rows(0)
                SiteID = DR("SiteID").ToString()
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", SiteID)
            End If
            DS.Dispose()
            MyComp = Nothing
        End If
        ' SiteInitialLoad is set to False before SaveDirtyData runs and the request moves to
        ' Site.aspx.
        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)
        SaveDirtyData()
        Response.Redirect("Site.aspx")
' Errors in this handler, including the redirect's ThreadAbortException, jump here and end the
' handler with no message.
Err_ItemAdd_Click:
    End Sub

End Class
