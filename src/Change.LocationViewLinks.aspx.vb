' Handles the page's view buttons. Each click checks Contact read permission, turns the current
' dropdown selections or text boxes into search filters kept in Session, calls SaveDirtyData, and
' redirects to a list page (Site, Organization, Department, Contact or LDAPContact). The site,
' organization and department handlers also build an exact-match filter from the cascading
' dropdowns. They ask the late-bound EasyAccess.biz component for the matching ID and keep the
' first one as a RecordLock*ID session value. The address, city and first-name handlers write
' either an SQL-style Like filter or an LDAP filter, chosen by Session ContactViaLDAP, with
' LdapFilterEscape guarding the LDAP text.
Imports System
Imports System.Data.SqlClient
Imports System.IO.StringWriter
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Microsoft.Win32
Imports ADODB

Imports System.Web
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Change
    Inherits Page

    ''' <summary>
    ''' Cascading dropdowns whose SelectedItem.Text feeds the criteria strings. A list with no items
    ''' has no SelectedItem, so reading its Text raises an error that goes to the click handler's
    ''' error path.
    ''' </summary>
    Protected WithEvents BusinessUnit As DropDownList 
    Protected WithEvents SiteDropDown As DropDownList 
    Protected WithEvents Organization As DropDownList 
    Protected WithEvents Department As DropDownList
    Protected WithEvents Type As DropDownList 
    ''' <summary>
    ''' Receives a client-side VBScript MsgBox block for permission failures and runtime errors. It
    ''' is written only on those paths, never on a successful click.
    ''' </summary>
    Protected WithEvents ErrorMessage As Literal 

    ''' <summary>
    ''' Narrows by company, business unit and site to find a single SiteID for record locking. The
    ''' looser filter saved for Site.aspx matches any site name that contains the selected text.
    ''' </summary>
    Private Sub ViewSite_Click(sender As Object, e As EventArgs) Handles ViewSite.Click
        ' Only when Session Tracing is exactly "False" does a runtime error jump to Err_Handler,
        ' which shows the error and ends the Sub with no redirect. In any other case the error
        ' propagates.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim MyComponent As Object         
        Dim SearchCriteria As String
        Dim SiteName As String
        Dim SiteID As Long

        'Check permissions before displaying record
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The message is read from Application state under a key made of the session language,
            ' a space and the English sentence, then wrapped in a VBScript MsgBox; nothing else
            ' happens on this click.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim rsObject As New ADODB.Recordset

        ' Only an item whose text is exactly one space skips the lookup. The inner tests use Trim,
        ' so an empty or all-blank item still enters this branch but adds no condition.
        If SiteDropDown.SelectedItem.Text <> " " Then

        
            ' Conditions are joined with and in company, business unit, site order, with single
            ' quotes doubled. For example, company North, a blank business unit and site King's
            ' Yard give " CompanyName = 'North' and SiteName = 'King''s Yard'".
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                SearchCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                ' A String that was never assigned has Len 0, so the first non-blank field starts
                ' the criteria and each later one is appended with and.
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        
            ' Remove then Add replaces any earlier value. The saved filter is a contains match on
            ' the site name alone, unlike the exact multi-field SearchCriteria used for the ID
            ' lookup.
            Session.Remove("SiteSearchCriteria") 
            Session.Add("SiteSearchCriteria", "SiteName Like '%" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "%'")

            SiteName = SiteDropDown.SelectedItem.Text

            ' The component is created late-bound through COM, so the EAGet call is not checked at
            ' compile time. Here it asks for SiteID from Site rows matching SearchCriteria, sorted
            ' by SiteName.
            MyComponent = CreateObject("EasyAccess.biz")
            rsObject = MyComponent.EAGet("Site", "SiteID", SearchCriteria, 9999, "SiteName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Gets requested information
            ' When several sites match, only the first row is used. With no match,
            ' RecordLockSiteID keeps whatever value it held before this click.
            If rsObject.EOF <> True Then
                rsObject.MoveFirst()
                SiteID = rsObject.Fields("SiteID").Value
                Session.Remove("RecordLockSiteID") 'recordlocking
                Session.Add("RecordLockSiteID", SiteID) 'recordlocking
            End If
            ' Close runs whether or not a row was found.
            rsObject.Close()
            MyComponent = Nothing
        Else
            ' For the single-space item, both the site filter and the lock ID are cleared, so
            ' neither reaches Site.aspx.
            Session.Remove("SiteSearchCriteria")
            Session.Remove("RecordLockSiteID")
        End If
        Session.Remove("SiteInitialLoad") 'multiplepages
        Session.Add("SiteInitialLoad", False)
        ' SaveDirtyData must come before Redirect, because Redirect ends the request and nothing
        ' after it runs on success.
        SaveDirtyData
        Response.Redirect("Site.aspx")

        ' Reached through On Error GoTo. A successful Redirect raises ThreadAbortException, and
        ' the TypeOf test lets that pass without showing a message box.
        Err_Handler:
        ' Double quotes are doubled and CR/LF become spaces, so the error description stays a
        ' valid one-line VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same flow as ViewSite_Click, one level deeper: the organization name is appended after the
    ''' company, business unit and site conditions.
    ''' </summary>
    Private Sub ViewOrg_Click(sender As Object, e As EventArgs) Handles ViewOrg.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim MyComponent As Object 
        Dim OrgID As Long     
        Dim SearchCriteria As String
        Dim OrgName As String

        'Check permissions before displaying record
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim rsObject As New ADODB.Recordset

        ' There is no Else branch here, unlike ViewSite_Click. For the single-space item, the
        ' earlier OrganizationSearchCriteria and RecordLockOrganizationID stay in Session and only
        ' the redirect happens.
        If Organization.SelectedItem.Text <> " " Then

        
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                SearchCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        
            Session.Remove("OrganizationSearchCriteria") 
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")

            OrgName = Organization.SelectedItem.Text

            MyComponent = CreateObject("EasyAccess.biz")
            ' The first matching OrganizationID becomes the lock ID. For example, North, a blank
            ' business unit, King's Yard and Sales produce " CompanyName = 'North' and SiteName =
            ' 'King''s Yard' And OrganizationName = 'Sales'".
            rsObject = MyComponent.EAGet("Organization", "OrganizationID", SearchCriteria, 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Gets requested information
            If rsObject.EOF <> True Then
                rsObject.MoveFirst()
                OrgID = rsObject.Fields("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID") 'recordlocking
                Session.Add("RecordLockOrganizationID", OrgID) 'recordlocking
            End If
            rsObject.Close()
            MyComponent = Nothing
        End If
        Session.Remove("OrganizationInitialLoad") 'multiplepages
        Session.Add("OrganizationInitialLoad", False)    
        SaveDirtyData
        Response.Redirect("Organization.aspx")

        Err_Handler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' The deepest of the three lookups, with up to five conditions ending in DepartmentName. Like
    ''' ViewOrg_Click, it has no Else branch to clear old department state.
    ''' </summary>
    Private Sub ViewDept_Click(sender As Object, e As EventArgs) Handles ViewDept.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim DeptID As Long     
        Dim MyComponent As Object 
        Dim SearchCriteria As String
        Dim DeptName As String

        'Check permissions before displaying record
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim rsObject As New ADODB.Recordset

        If Department.SelectedItem.Text <> " " Then

        
            If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
                SearchCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
            End If

            If Trim(BusinessUnit.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(SiteDropDown.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "SiteName  = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(SiteDropDown.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            If Trim(Organization.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = "OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " And OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
                End If
            End If

            ' When every dropdown above is blank, the criteria starts with a leading space, as the
            ' company and business unit clauses also do.
            If Trim(Department.SelectedItem.Text) <> "" Then
                If Len(SearchCriteria) = 0 Then
                    SearchCriteria = " DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteria = SearchCriteria & " and DepartmentName = '" & Replace(Department.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        
            Session.Remove("DepartmentSearchCriteria") 
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")

            DeptName = Department.SelectedItem.Text

            MyComponent = CreateObject("EasyAccess.biz")
            ' Same lookup as the other two, against Department for DepartmentID; the first row
            ' sets RecordLockDepartmentID.
            rsObject = MyComponent.EAGet("Department", "DepartmentID", SearchCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) ' Gets requested information
            If rsObject.EOF <> True Then
                rsObject.MoveFirst()
                DeptID = rsObject.Fields("DepartmentID").Value
                Session.Remove("RecordLockDepartmentID") 'recordlocking
                Session.Add("RecordLockDepartmentID", DeptID) 'recordlocking
            End If
            rsObject.Close()
            MyComponent = Nothing
        End If
        Session.Remove("DepartmentInitialLoad") 'multiplepages
        Session.Add("DepartmentInitialLoad", False)
        SaveDirtyData
        Response.Redirect("Department.aspx")

        Err_Handler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Searches contacts by the Address text box instead of the dropdowns, then picks the LDAP or
    ''' SQL-style path.
    ''' </summary>
    Private Sub ViewAdd_Click(sender As Object, e As EventArgs) Handles ViewAdd.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
   
        'Check permissions before displaying record
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        
        ' SaveDirtyData runs right after the permission check here, earlier than in the dropdown
        ' handlers, but still before any redirect.
        SaveDirtyData
        Session.Remove("ContactSearchCriteria") 
        Session.Remove("ContactInitialLoad") 'multiplepages
        Session.Add("ContactInitialLoad", False)
        
        ' Only the exact string Enabled selects LDAP. The LDAP filter is a prefix match on
        ' postalAddress, so 12 Main gives "(& (postalAddress=12 Main*) )". The other path is a
        ' contains match on StreetAddress.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (postalAddress=" & LdapFilterEscape(Address.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' No Remove is needed here, because ContactSearchCriteria was already removed above.
            Session.Add("ContactSearchCriteria", "StreetAddress Like '%" & Replace(Address.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

        Err_Handler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Same as ViewAdd_Click, but uses the City box, the LDAP l attribute and the City column.
    ''' </summary>
    Private Sub ViewCity_Click(sender As Object, e As EventArgs) Handles ViewCity.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
   
        'Check permissions before displaying record
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        
        SaveDirtyData
        Session.Remove("ContactSearchCriteria") 
        Session.Remove("ContactInitialLoad") 'multiplepages
        Session.Add("ContactInitialLoad", False)
        
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (l=" & LdapFilterEscape(City.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "City Like '%" & Replace(City.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

        Err_Handler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Like ViewAdd_Click, but first resets more contact list state. It clears the lock ID,
    ''' highlighted row and page index, sets the grid type to Contact and sets ContactRedirect to
    ''' True, so no earlier list position carries over in Session.
    ''' </summary>
    Private Sub ViewFN_Click(sender As Object, e As EventArgs) Handles ViewFN.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
       
        'Check permissions before displaying record
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        
        SaveDirtyData
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID") 'recordlocking
        Session.Remove("HighlightedContactDatagridID") 'highlight datagrid items
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove ("ContactRedirect") 'this variable makes sure the page is not redirected back to this page when viewing a record
        Session.Add ("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad") 'multiplepages
        Session.Add("ContactInitialLoad", False)     
        
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' The first name is matched by prefix on givenname in the LDAP path and by contains on
            ' FirstName in the other path.
            Session.Add("LDAPContactSearchCriteria", "(& (givenname=" & LdapFilterEscape(FirstName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "FirstName Like '%" & Replace(FirstName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

        Err_Handler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Escapes characters that have meaning in an LDAP search filter as a backslash plus two hex
    ''' digits, so user text is matched literally. For example, "a*(b)" becomes "a\2a\28b\29".
    ''' Nothing is returned unchanged, and an empty string yields an empty string.
    ''' </summary>
    Private Shared Function LdapFilterEscape(ByVal value As String) As String
        If value Is Nothing Then Return value
        Dim sb As New System.Text.StringBuilder()
        ' The backslash itself must be escaped too, or an input backslash would be read as the
        ' start of an escape sequence.
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\5c")
                ' Because the user's own asterisks are escaped, the * that callers append after
                ' this result is the only wildcard in the filter.
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                ' NUL is escaped as well. Every other character, including non-ASCII, is copied as
                ' it is.
                Case ControlChars.NullChar
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

End Class
