' Handles the incident page's lookup buttons, which move from the incident form to the business
' unit, site, organization, department and contact pages. Each of the four record lookups first
' checks read rights on the Contact module. It then builds an equality filter from the company,
' business unit, site, organization and department drop-downs, down to its own level, and queries
' the late-bound business object for matching IDs. It stores a Like search pattern and the first
' matching ID in Session. It then sets the target page's InitialLoad session flag to False, calls
' SaveDirtyData and redirects. The contact button skips the lookup and picks its target page from
' a session flag.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filters on company and business unit only. For example, company North and unit East give the
    ''' filter " CompanyName = 'North' and BusinessUnitName = 'East'".
    ''' </summary>
    Private Sub BusinessUnitLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusinessUnitLookup.Click
        Dim sWhere As String

        ' Error trapping is switched on only when the Tracing session value is the string False.
        ' In that case a runtime error jumps to the ErrorHandler label, which ends the Sub without
        ' any further steps. Otherwise errors propagate out of the handler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim rsNav As DataSet
        Dim bizObject As Object
        Dim aRec As DataRow

        Dim l As Long

        ' Quotes in the login ID are doubled before the check, as with every value spliced into
        ' filter text here. If the check fails, a VBScript MsgBox block is written into
        ' ErrorMessage, with its text looked up in Application state by the language prefix plus
        ' the English message. The handler then returns before touching Session or redirecting.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank business unit skips the search pattern, the lookup and the ID update, but the
        ' flag reset, the save and the redirect below still run.
        If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
            Session.Remove("BusinessUnitSearchCriteria")
            ' Quotes are doubled inside the pattern, so O'Neil is stored as BusinessUnitName Like
            ' '%O''Neil%'. Any earlier pattern under this key is discarded first.
            Session.Add("BusinessUnitSearchCriteria", "BusinessUnitName Like '%" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "%'")

            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                sWhere = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If (Trim(BusinessUnit.SelectedItem.Text) <> "") Then
                ' An unassigned String has Len 0, so the first clause present starts the filter
                ' and each later clause is prefixed with and.
                If Len(sWhere) = 0 Then
                    sWhere = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            bizObject = CreateObject("BizClass.NET")
            ' Rows come back sorted by BusinessUnitName ascending, so when several units match,
            ' the first in that order is the one recorded.
            rsNav = bizObject.EAGet("BusinessUnit", "BusinessUnitID", sWhere, 9999, "BusinessUnitName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no matching row, the RecordLockBusinessUnitID entry is left as it was and keeps
            ' any ID from an earlier lookup.
            If rsNav.Tables(0).Rows.Count > 0 Then
                aRec = rsNav.Tables(0).Rows(0)
                ' The ID's string form is converted into the Long. A non-numeric value raises an
                ' error, which follows the Tracing rule above.
                l = aRec("BusinessUnitID").ToString
                Session.Remove("RecordLockBusinessUnitID")
                Session.Add("RecordLockBusinessUnitID", l)
            End If
            rsNav.Dispose()
            bizObject = Nothing

        End If

        ' Reached on every path that passed the permission check, whether or not a lookup ran.
        Session.Remove("BusinessUnitInitialLoad")
        Session.Add("BusinessUnitInitialLoad", False)

        ' SaveDirtyData must come first, because Response.Redirect ends processing of this request
        ' and nothing after it runs.
        SaveDirtyData()
        Response.Redirect("BusinessUnit.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Adds the site name to the company and business unit clauses. With only a site chosen, the
    ''' filter is just SiteName  = '...'.
    ''' </summary>
    Private Sub SiteLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteLookup.Click
        Dim sWhere, SiteName As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim rsNav As DataSet
        Dim bizObject As Object
        Dim aRec As DataRow

        Dim l As Long

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank site skips the search pattern and the lookup, leaving RecordLockSiteID
        ' unchanged.
        If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                sWhere = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If (Trim(BusinessUnit.SelectedItem.Text) <> "") Then
                If Len(sWhere) = 0 Then
                    sWhere = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' This repeats the outer test, so inside this block the site clause is always added.
            If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                If Len(sWhere) = 0 Then
                    sWhere = "SiteName  = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("SiteSearchCriteria")
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "%'")

            SiteName = SiteDropDownList.SelectedItem.Text

            bizObject = CreateObject("BizClass.NET")
            ' The first SiteID in ascending SiteName order is the one recorded.
            rsNav = bizObject.EAGet("Site", "SiteID", sWhere, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' No match leaves any earlier RecordLockSiteID in place.
            If rsNav.Tables(0).Rows.Count > 0 Then
                aRec = rsNav.Tables(0).Rows(0)
                l = aRec("SiteID").ToString
                Session.Remove("RecordLockSiteID")
                Session.Add("RecordLockSiteID", l)
            End If
            rsNav.Dispose()
            bizObject = Nothing
        End If

        Session.Remove("SiteInitialLoad")
        Session.Add("SiteInitialLoad", False)

        SaveDirtyData()
        Response.Redirect("Site.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Uses all four levels from company through organization. Each clause is added only when its
    ''' drop-down text is non-blank after trimming.
    ''' </summary>
    Private Sub OrganizationLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrganizationLookup.Click
        Dim sWhere As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim rsNav As DataSet
        Dim bizObject As Object
        Dim aRec As DataRow

        Dim l As Long
        Dim OrganizationName As String

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' This test compares the untrimmed text with a single space. An item with empty text
        ' therefore passes, and the Trim test further down then leaves out the organization
        ' clause, so the filter covers only the higher levels.
        If Organization.SelectedItem.Text <> " " Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                sWhere = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If (Trim(BusinessUnit.SelectedItem.Text) <> "") Then
                If Len(sWhere) = 0 Then
                    sWhere = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                If Len(sWhere) = 0 Then
                    sWhere = "SiteName  = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(sWhere) = 0 Then
                    sWhere = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("OrganizationSearchCriteria")
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")

            OrganizationName = Organization.SelectedItem.Text

            bizObject = CreateObject("BizClass.NET")
            ' The first OrganizationID in ascending OrganizationName order is the one recorded,
            ' and no match keeps the previous session value.
            rsNav = bizObject.EAGet("Organization", "OrganizationID", sWhere, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If rsNav.Tables(0).Rows.Count > 0 Then
                aRec = rsNav.Tables(0).Rows(0)
                l = aRec("OrganizationID").ToString
                Session.Remove("RecordLockOrganizationID")
                Session.Add("RecordLockOrganizationID", l)
            End If
            rsNav.Dispose()
            bizObject = Nothing
        End If

        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)

        SaveDirtyData()
        Response.Redirect("Organization.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Uses all five levels. For example, site S1 and department Ops, with nothing else chosen,
    ''' give "SiteName  = 'S1' and DepartmentName = 'Ops'".
    ''' </summary>
    Private Sub DepartmentLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepartmentLookup.Click
        Dim sWhere As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim rsNav As DataSet
        Dim bizObject As Object
        Dim aRec As DataRow

        Dim l As Long
        Dim DepartmentName As String

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Department.SelectedItem.Text) <> "" Then
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                sWhere = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If (Trim(BusinessUnit.SelectedItem.Text) <> "") Then
                If Len(sWhere) = 0 Then
                    sWhere = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDownList.SelectedItem.Text) <> "" Then
                If Len(sWhere) = 0 Then
                    sWhere = "SiteName  = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and SiteName = '" & Replace(SiteDropDownList.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(sWhere) = 0 Then
                    sWhere = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' This repeats the outer test, so inside this block the department clause is always
            ' added last.
            If Trim(Department.SelectedItem.Text) <> "" Then
                If Len(sWhere) = 0 Then
                    sWhere = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                Else
                    sWhere = sWhere & " and DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            Session.Remove("DepartmentSearchCriteria")
            ' The pattern matches any department name containing the chosen text, not only an
            ' exact match like the filter above.
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")

            DepartmentName = Department.SelectedItem.Text

            bizObject = CreateObject("BizClass.NET")
            ' The first DepartmentID in ascending DepartmentName order is the one recorded.
            rsNav = bizObject.EAGet("Department", "DepartmentID", sWhere, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' With no matching row, RecordLockDepartmentID keeps whatever an earlier lookup
            ' stored.
            If rsNav.Tables(0).Rows.Count > 0 Then
                aRec = rsNav.Tables(0).Rows(0)
                l = aRec("DepartmentID").ToString
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", l)
            End If
            rsNav.Dispose()
            bizObject = Nothing
        End If

        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)

        SaveDirtyData()
        Response.Redirect("Department.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' No permission check or lookup happens here. Contact.aspx is chosen for any ContactViaLDAP
    ''' value other than exactly Enabled, including a missing value.
    ''' </summary>
    Private Sub ContactInfoViaLDAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactInfoViaLDAP.Click
        SaveDirtyData()

        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If
    End Sub
End Class
