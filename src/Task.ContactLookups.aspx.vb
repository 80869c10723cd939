' Turns the task form's contact, company and organization selections into search state kept in
' Session, then moves the user to the matching page or refills a drop-down list. Each button
' handler first checks Read permission on the "Contact" module. It then calls SaveDirtyData,
' resets the paging and highlight keys, stores new criteria and redirects. When
' Session("ContactViaLDAP") is "Enabled", the contact searches store an LDAP filter built with
' LdapFilterEscape and go to LDAPContact.aspx instead of storing a SQL-style condition. The
' Organization handler does not redirect; it rebuilds the Department list from the business
' object, filtered by the current company, business unit, site and organization.
Imports System.Web.UI

Partial Class Task
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Opens the contact chosen in ContactID. When a value is selected, it looks up that contact's
    ''' Contact_ID with the business object and stores it as the record to open.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button14.Click
        ' The error handler is installed only when Tracing is exactly "False". Any other value
        ' lets errors propagate. With the handler on, any error jumps to ErrorHandler, which exits
        ' silently, so no redirect happens.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim objectContact                               'VB object
        Dim rsContact As ADODB.Recordset                'ADO recordset object
        Dim Items() As Object                           'VB array

        ' Single quotes in the login ID are doubled, the same escaping used for every SQL-style
        ' string here. On denial, a client-side VBScript MsgBox is written into ErrorMessage, and
        ' the handler stops before saving or redirecting. The message text is an Application
        ' lookup keyed by the language prefix plus the English sentence.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' This runs before the redirect, because Response.Redirect(url) ends the request and
        ' nothing after it runs.
        Call SaveDirtyData()

        ' A missing selection or a blank value skips the lookup, and all the key changes below.
        ' The redirect still happens, with whatever ContactSearchCriteria was already in Session.
        If Not IsNothing(ContactID.SelectedItem) Then
            If Trim(ContactID.SelectedItem.Value) <> "" Then
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                ' A value such as O'Neil becomes ContactID = 'O''Neil'.
                Session.Add("ContactSearchCriteria", "ContactID = " & "'" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                'retrieve the Contact's record using the SelectedItem value

                rsContact = New ADODB.Recordset

                objectContact = CreateObject("EasyAccess.biz")
                rsContact = objectContact.EAGet("Contact", "Contact_ID", "ContactID = " & "'" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' Only the first matching row's Contact_ID is stored. If nothing matches,
                ' RecordLockContactID keeps its earlier value, because it is not removed first.
                If Not rsContact.EOF Then
                    rsContact.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", rsContact.Fields("Contact_ID").Value)
                End If

                ' The recordset is closed and the object released whether or not a row was found.
                rsContact.Close()
                objectContact = Nothing
            End If
        End If

        ' The LDAP filter uses the item's displayed Text, not its Value, as a prefix match. For
        ' example, "jsm" becomes "(& (sAMAccountName=jsm*) )". The trailing * is added after
        ' escaping, so it stays a wildcard, while a * inside the text becomes \2a.
        If Session("ContactViaLDAP") = "Enabled" Then
            ' The key is removed even when nothing is selected, so the LDAP page then gets no
            ' criteria.
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(ContactID.SelectedItem) Then
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & LdapFilterEscape(ContactID.SelectedItem.Text) & "*) )")
            End If
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub

' Errors end the handler with no message to the user.
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the Company page for the company chosen in CompanyDropDownList, or for all companies
    ''' when the choice is blank.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim CompanyID As Long
        Dim CompanyName As String
        Dim objectCompany                               'VB object
        Dim rsCompany As ADODB.Recordset                'ADO recordset object
        Dim Items() As Object                           'VB array

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Reading SelectedItem.Text raises an error when nothing is selected. That error goes to
        ' ErrorHandler when tracing is off.
        If Trim(CompanyDropDownList.SelectedItem.Text) <> "" Then
            Session.Remove("CompanySearchCriteria")
            ' The stored search is a substring match, so "Acme" becomes CompanyName Like '%Acme%'.
            ' The lookup below uses exact equality to find a single CompanyID.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")

            rsCompany = New ADODB.Recordset

            CompanyName = CompanyDropDownList.SelectedItem.Text

            objectCompany = CreateObject("EasyAccess.biz")
            rsCompany = objectCompany.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(CompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' RecordLockCompanyID and CompanyRedirect are set only when an exact name match
            ' exists.
            If Not rsCompany.EOF Then
                rsCompany.MoveFirst()
                CompanyID = rsCompany.Fields("CompanyID").Value

                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            rsCompany.Close()
            objectCompany = Nothing
        Else
            ' "1=1" is a condition every row satisfies, so the Company page lists every company.
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "1=1")
        End If

        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Session.Remove("CompanyInitialLoad")
        ' The flag is stored as a Boolean False, not the string "False" used for other flags here.
        Session.Add("CompanyInitialLoad", False)

        ' Unlike the other handlers, this one saves after updating Session, but it still saves
        ' before the redirect.
        Call SaveDirtyData()

        Response.Redirect("Company.aspx")

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Refills Department with the departments that match all four organizational selections on the
    ''' form.
    ''' </summary>
    Private Sub Organization_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Organization.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The redirect ends the request, so nothing below runs for an expired session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim i As Object
        Dim objectTime As Object
        Dim rsOrganization As New ADODB.Recordset
        i = 0
        Dim SearchCriteria As Object
        'Setup Search Criteria
        If Trim(CompanyDropDownList.SelectedItem.Text) = "" Then
            SearchCriteria = " (CompanyID = 0 or CompanyID is Null) "
        Else
            SearchCriteria = " CompanyName = '" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(BusinessUnit.SelectedItem.Text) = "" Then
            SearchCriteria = SearchCriteria & " and (BusinessUnitID = 0 or BusinessUnitID is Null) "
        Else
            SearchCriteria = SearchCriteria & " and BusinessUnitName = '" & Replace(BusinessUnit.SelectedItem.Text, "'", "''") & "'"
        End If

        If Trim(TaskSite.SelectedItem.Text) = "" Then
            SearchCriteria = SearchCriteria & " and (SiteID = 0 or SiteID is Null) "
        Else
            SearchCriteria = SearchCriteria & " and SiteName = '" & Replace(TaskSite.SelectedItem.Text, "'", "''") & "'"
        End If

        ' A blank organization adds no condition, unlike a blank company, business unit or site.
        If Trim(Organization.SelectedItem.Text) <> "" Then
            SearchCriteria = SearchCriteria & " and OrganizationName = '" & Replace(Organization.SelectedItem.Text, "'", "''") & "'"
        End If

        'Now populate all departments
        '-----------------------------------------------------------------------
        Department.Items.Clear()
        ' Entry 0 is a blank choice with value 0. The counter i starts at 0 and is incremented
        ' before each Add, so Items(i) is always the entry just added.
        Department.Items.Add(" ")
        Department.Items(0).Text = " "
        Department.Items(0).Value = 0
        i = 0
        objectTime = CreateObject("EasyAccess.biz")
        rsOrganization = objectTime.EAGet("Department", "DepartmentID, DepartmentName", SearchCriteria, 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If Not rsOrganization.EOF Then
            rsOrganization.MoveFirst()
            Do While Not rsOrganization.EOF
                ' Rows with a Null DepartmentName are skipped without advancing i, which keeps i
                ' in step with the list.
                If Not IsDBNull(rsOrganization.Fields("DepartmentName").Value) Then
                    i = i + 1
                    Department.Items.Add(rsOrganization.Fields("DepartmentName").Value)
                    Department.Items(i).Text = rsOrganization.Fields("DepartmentName").Value
                    Department.Items(i).Value = rsOrganization.Fields("DepartmentID").Value
                End If
                rsOrganization.MoveNext()
            Loop
        End If
        rsOrganization.Close()
        objectTime = Nothing
        ' Focus moves to the refilled list.
        Call SetFocus(Department)

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Searches contacts by first name. The same reset-and-redirect pattern is repeated in the
    ''' last-name, phone and e-mail handlers.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button13.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Call SaveDirtyData()

        ' The locked contact ID, highlight and page index are cleared, so no earlier selection
        ' carries over to the target page.
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' This is a prefix match on givenname. In this branch, ContactSearchCriteria stays
            ' removed.
            Session.Add("LDAPContactSearchCriteria", "(& (givenname=" & LdapFilterEscape(FirstName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' This is a substring match. For example, "Ann" becomes FirstName Like '%Ann%'.
            Session.Add("ContactSearchCriteria", "FirstName Like '%" & Replace(FirstName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Searches contacts by last name. The LDAP attribute is sn.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button12.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Call SaveDirtyData()

        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (sn=" & LdapFilterEscape(LastName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "LastName Like '%" & Replace(LastName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Searches contacts by phone. The LDAP attribute is telephoneNumber.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Call SaveDirtyData()

        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (telephoneNumber=" & LdapFilterEscape(Phone.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "Phone Like '%" & Replace(Phone.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Searches contacts by e-mail. Here ContactSearchCriteria is set before the branch, so it is
    ''' also in Session when the LDAP page is used.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Call SaveDirtyData()

        Session.Remove("ContactSearchCriteria")
        Session.Add("ContactSearchCriteria", "EMail Like '%" & Replace(EMail.Text, "'", "''") & "%'")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (mail=" & LdapFilterEscape(EMail.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Escapes the characters that are special in an LDAP search filter as a backslash plus two hex
    ''' digits, in a single pass, so added backslashes are never escaped again. For example, a*(b)
    ''' becomes a\2a\28b\29. Nothing returns an empty string.
    ''' </summary>
    Private Function LdapFilterEscape(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ControlChars.NullChar
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function
End Class
