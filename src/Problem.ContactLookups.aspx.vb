' These handlers serve the Problem page's navigation links and contact and company lookups.
' Navigation handlers call SaveDirtyData, adjust a few session flags, then redirect to another
' page. Lookup handlers first ask the late-bound EasyAccess.biz object whether the login may read
' the Contact module. They then reset contact grid keys in Session and store a search string for
' the target page. That string is an LDAP filter when ContactViaLDAP is "Enabled" and a SQL WHERE
' fragment otherwise. Session is the only channel between this page and the page it redirects to.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports ADODB


Partial Public Class Problem
    Inherits System.Web.UI.Page

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Errors are trapped only when Tracing is exactly "False". The errorHandler label does
        ' nothing, so a failure just ends the handler without a message. For any other value,
        ' including a missing key, errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        ' The flags are stored as the strings "True" and "False", not Booleans, so readers must
        ' compare them as text.
        Session.Add("OpenProblemRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        ' Dropping the saved page index means the search grid gets no stored page from an earlier
        ' visit.
        Session.Remove("ProblemSearchDatagridPage")
        Response.Redirect("ProblemSearch.aspx")

errorHandler:
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        ' This is the only handler here that calls ClearDirtyData rather than SaveDirtyData before
        ' leaving, and it sets StartNewProblem before reloading Problem.aspx.
        ClearDirtyData()
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")

errorHandler:
    End Sub

    ''' <summary>
    ''' There is no On Error statement here, so errors propagate whatever Tracing holds.
    ''' </summary>
    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        SaveDirtyData()
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        ' The comparison is exact text, so any value other than "Enabled", including a missing
        ' key, sends the user to Contact.aspx.
        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

errorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        ' The destination is not fixed; it is whatever page name was earlier stored under
        ' ConsolePage.
        Response.Redirect(Session("ConsolePage"))

errorHandler:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Response.Redirect("ProblemWorklog.aspx")

errorHandler:
    End Sub

    ''' <summary>
    ''' This has no Handles clause, so it runs only if it is attached to an event some other way.
    ''' </summary>
    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAttachments.aspx")

errorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAudit.aspx")

errorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        SaveDirtyData()
        Response.Redirect("ProblemAssociations.aspx")

errorHandler:
    End Sub

    ''' <summary>
    ''' Returns whether the login may perform PermissionType on EAModule, as answered by
    ''' EasyAccess.biz. With Tracing "False", any COM failure jumps to the end before the result is
    ''' assigned, so the function returns the Boolean default False. Callers then treat that failure
    ''' as a denial.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        ' For LDAP logins the check uses the login type as the agent ID, so every user of that
        ' type gets the same answer, whatever ID was passed in.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim CheckPermissionsVar As Object
        CheckPermissionsVar = CreateObject("EasyAccess.biz")
        ' Login type, login ID and the session ID are passed along with the request, so the
        ' component can judge the call in the context of this session.
        CheckPermissions = CheckPermissionsVar.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissionsVar = Nothing

errorHandler:
        ' The success path also passes through the label, so Exit Function is reached in both
        ' cases.
        Exit Function

    End Function

    ''' <summary>
    ''' Escapes the characters that carry meaning in an LDAP filter value, writing each as a
    ''' backslash and two hex digits. For example, a*b(c becomes a\2ab\28c. Nothing becomes an empty
    ''' string, so a caller's filter such as (givenname=*) then matches any entry that has that
    ''' attribute.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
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
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' There is no On Error here, so errors propagate. A single space stands for the blank list
    ''' entry. Only a real selection sets the record lock and an exact-match criterion with quotes
    ''' doubled, so O'Neil gives ContactID = 'O''Neil'.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SaveDirtyData()

        If Not IsNothing(ContactID.SelectedItem) AndAlso ContactID.SelectedItem.Text <> " " Then
            Session.Remove("RecordLockContactID")
            Session.Add("RecordLockContactID", ContactID.SelectedItem.Text)
            Session.Remove("ContactSearchCriteria")
            Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactID.SelectedItem.Text, "'", "''") & "'")
        End If

        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

    End Sub

    Private Sub FirstNameLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNameLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        ' Quotes in the login ID are doubled before the check. For LDAP logins, CheckPermissions
        ' replaces that ID anyway.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The message text is fetched from Application under the language prefix plus the
            ' English sentence. It is then emitted as a client-side VBScript MsgBox inside the
            ' ErrorMessage control.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        ' The criterion, record lock, highlighted row and page index from earlier contact searches
        ' are cleared first. Grid type, initial load and redirect flags are then set, so
        ' Contact.aspx gets only this lookup's state.
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' The LDAP filter is a prefix match, while the SQL branch is a substring match. With
            ' "Jo", LDAP gets (& (givenname=Jo*) ) and SQL gets FirstName Like '%Jo%', so the two
            ' can return different sets.
            Session.Add("LDAPContactSearchCriteria", "(& (givenname=" & EscapeLdapFilterValue(FirstName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' ContactSearchCriteria is set only in this branch, so after the removal above, the
            ' LDAP path leaves it absent.
            Session.Add("ContactSearchCriteria", "FirstName Like '%" & Replace(FirstName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

errorHandler:
    End Sub

    Private Sub LastNameLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastNameLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        ' This follows the same pattern as FirstNameLookup_Click, except that it searches the sn
        ' attribute or the LastName column.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (sn=" & EscapeLdapFilterValue(LastName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "LastName Like '%" & Replace(LastName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

errorHandler:
    End Sub

    Private Sub PhoneLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        ' This follows the same pattern, using telephoneNumber for LDAP and the Phone column for
        ' SQL. For SQL, the typed phone text must appear as written, punctuation included.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (telephoneNumber=" & EscapeLdapFilterValue(Phone.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "Phone Like '%" & Replace(Phone.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

errorHandler:
    End Sub

    Private Sub EMailLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EMailLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        Session.Remove("ContactSearchCriteria")
        ' Unlike the other contact lookups, the SQL criterion is stored before the branch, so it
        ' stays in Session even when the LDAP page is used.
        Session.Add("ContactSearchCriteria", "EMail Like '%" & Replace(EMail.Text, "'", "''") & "%'")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        Session.Remove("RecordLockContactID")
        Session.Remove("HighlightedContactDatagridID")
        Session.Remove("ContactPageIndex")
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' The mail filter is a prefix match, so a partial address must start at the beginning
            ' of the stored value.
            Session.Add("LDAPContactSearchCriteria", "(& (mail=" & EscapeLdapFilterValue(EMail.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

errorHandler:
    End Sub


    Private Sub CompanyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim GetCompanyDetailsVar As Object
        ' Only the first matching row's CompanyID is kept. With duplicate company names, the one
        ' first in name order wins.
        Dim CompanyID As Long
        Dim CompanyName As String
        Dim CompanyRS As New ADODB.Recordset

        SaveDirtyData()

        ' A single space is the blank list entry. Choosing it skips the criterion and the ID
        ' lookup but still redirects to Company.aspx.
        If CompanyDropDownList.SelectedItem.Text <> " " Then

            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")
            CompanyName = CompanyDropDownList.SelectedItem.Text
            GetCompanyDetailsVar = CreateObject("EasyAccess.biz")
            ' The fetch uses an exact name match, capped at 9999 rows and sorted by name
            ' ascending, and returns only the CompanyID column.
            CompanyRS = GetCompanyDetailsVar.EAGet("Company", "CompanyID", "CompanyName = '" & _
                                                  Replace(CompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' If no row matches, RecordLockCompanyID and CompanyRedirect are left as they were,
            ' while the grid keys below are still reset.
            If Not CompanyRS.EOF Then
                CompanyRS.MoveFirst()
                CompanyID = CompanyRS.Fields("CompanyID").Value
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            ' The recordset is closed, and the COM reference released, inside the selected-company
            ' branch. Neither exists outside it.
            CompanyRS.Close()
            GetCompanyDetailsVar = Nothing
        End If

        ' These grid resets run whether or not a company was chosen.
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        Response.Redirect("Company.aspx")

errorHandler:
    End Sub

    ''' <summary>
    ''' There is no On Error here, so errors propagate. Unlike the name, phone and e-mail lookups,
    ''' it does not reset the record lock, highlighted row, page index, grid type or
    ''' ContactRedirect.
    ''' </summary>
    Private Sub AddressLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressLookup.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()
        Session.Remove("ContactSearchCriteria")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' For LDAP it searches postalAddress by prefix. For SQL it searches the StreetAddress
            ' column by substring.
            Session.Add("LDAPContactSearchCriteria", "(& (postalAddress=" & EscapeLdapFilterValue(Address.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "StreetAddress Like '%" & Replace(Address.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

    End Sub

    Private Sub CityLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CityLookup.Click

        If Session("Tracing") = "False" Then On Error GoTo errorHandler

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        ' As with AddressLookup_Click, only the criterion and initial-load flag are reset, so
        ' other contact grid keys from earlier searches remain.
        Session.Remove("ContactSearchCriteria")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' The l attribute holds the locality, used here for the city, and is matched by
            ' prefix.
            Session.Add("LDAPContactSearchCriteria", "(& (l=" & EscapeLdapFilterValue(City.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "City Like '%" & Replace(City.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If

errorHandler:
    End Sub

End Class
