Imports System.Data.SqlClient
Imports system.web.ui
Imports System.Web.HttpContext
Partial Public Class Requisition
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves pending edits, then sets MyRequisitionsRedirect to "True" and
    ''' MyPendingRequisitionsRedirect to "False", so RequisitionSearch.aspx receives exactly one
    ''' "True" flag. LinkButton1 sets the same pair the other way round. When Tracing is "False",
    ''' any error jumps to bypass and is dropped. Any other value, including an unset one, lets the
    ''' error propagate.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "True")
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")
bypass:
    End Sub

    ''' <summary>
    ''' Mirrors LinkButton2_Click: the pending flag becomes "True" and the other "False", so the
    ''' search page opens on pending requisitions instead.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "True")
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "False")
        Response.Redirect("RequisitionSearch.aspx")
bypass:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one discards unsaved edits with ClearDirtyData
    ''' instead of saving them. It leaves StartNewRequisition as "True" for Requisition.aspx to read
    ''' when this same page reloads.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        ClearDirtyData()
        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")
bypass:
    End Sub

    ''' <summary>
    ''' The destination comes from the session's ConsolePage value, so each login returns to its own
    ''' console page; edits are saved first.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
bypass:
    End Sub

    ''' <summary>
    ''' Each navigation handler calls SaveDirtyData before redirecting, so the form's edits are kept
    ''' when the user leaves for the worklog, attachment, audit or association page.
    ''' </summary>
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Response.Redirect("RequisitionWorklog.aspx")
bypass:
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attach.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Response.Redirect("RequisitionAttachments.aspx")
bypass:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Response.Redirect("RequisitionAudit.aspx")
bypass:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo bypass
        SaveDirtyData()
        Response.Redirect("RequisitionAssociations.aspx")
bypass:
    End Sub

    ''' <summary>
    ''' Returns the business object's answer to whether AgentID holds PermissionType on module
    ''' EAModule. Sessions whose LoginType is "LDAP-Agent" or "LDAP-Contact" are checked under that
    ''' type name instead of their own ID, so all such logins share one permission set. If an error
    ''' is swallowed through bypass, the function keeps its default False, which callers treat as
    ''' denied.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, _
    ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo bypass
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        CheckPermissions = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
bypass:
    End Function

    ''' <summary>
    ''' Opens the contact selected in ContactID. Without Read permission on Contact, a localized
    ''' message is written into ErrorMessage as a client-side VBScript MsgBox. The method then stops
    ''' before saving or redirecting.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        ' Single quotes in the login ID are doubled before the check, the same escaping that the
        ' SQL criteria below use.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
        ' Both checks are needed. SelectedItem can be Nothing when the list is empty, and a value
        ' of blanks alone counts as no selection, in which case no criteria or lock are set.
        If Not IsNothing(ContactID.SelectedItem) Then
            If Trim(ContactID.SelectedItem.Value) <> "" Then
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                ' Exact match on the selected value: for a value O'Neil, the criteria become
                ' ContactID = 'O''Neil'.
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                Dim BizClass As Object
                BizClass = CreateObject("BizClass.NET")
                Dim objs As DataSet = BizClass.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID())
                ' Only the first matching row's Contact_ID becomes the record to lock. With no
                ' rows, RecordLockContactID keeps whatever it held before.
                If objs.Tables(0).Rows.Count > 0 Then
                    Dim obj As DataRow = objs.Tables(0).Rows(0)
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", obj("Contact_ID").ToString())
                End If
                objs.Dispose()
                BizClass = Nothing
            End If
        End If
        ' The LDAP branch filters on the item's displayed Text, while the SQL criteria above use
        ' its Value. The trailing * makes it a prefix match on the account name. With nothing
        ' selected, the LDAP criteria stay removed but the redirect still happens.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(ContactID.SelectedItem) Then
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(ContactID.SelectedItem.Text) & "*) )")
            End If
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If
bypass:
    End Sub

    ''' <summary>
    ''' Searches contacts by first name. Old criteria, lock, highlight and paging are cleared first
    ''' so Contact.aspx starts a fresh search. ContactInitialLoad is stored as the Boolean False,
    ''' not as a string like the other flags.
    ''' </summary>
    Private Sub FirstNameLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNameLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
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
        ' ContactSearchCriteria was removed above and is only re-added in the SQL branch, so an
        ' LDAP search leaves it unset.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (givenname=" & EscapeLdapFilterValue(FirstName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Substring match: typing Ann gives FirstName Like '%Ann%', which finds Ann, Joanne
            ' and Hannah alike.
            Session.Add("ContactSearchCriteria", "FirstName Like '%" & Replace(FirstName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If
bypass:
    End Sub

    ''' <summary>
    ''' Same flow as FirstNameLookup_Click, applied to the last name and the sn attribute.
    ''' </summary>
    Private Sub LastNameLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastNameLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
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
            ' The filter ends in *, so LDAP matches names that start with the typed text, whereas
            ' the SQL branch matches the text anywhere in LastName.
            Session.Add("LDAPContactSearchCriteria", "(& (sn=" & EscapeLdapFilterValue(LastName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "LastName Like '%" & Replace(LastName.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If
bypass:
    End Sub

    ''' <summary>
    ''' Same flow on the phone number, against telephoneNumber in LDAP or Phone in SQL. The SQL
    ''' substring match lets a partial number, such as its last four digits, find the contact.
    ''' </summary>
    Private Sub PhoneLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhoneLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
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
            Session.Add("LDAPContactSearchCriteria", "(& (telephoneNumber=" & EscapeLdapFilterValue(Phone.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "Phone Like '%" & Replace(Phone.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If
bypass:
    End Sub

    ''' <summary>
    ''' Same flow on the e-mail address, against the mail attribute or the EMail column.
    ''' </summary>
    Private Sub EMailLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EMailLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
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
            Session.Add("LDAPContactSearchCriteria", "(& (mail=" & EscapeLdapFilterValue(EMail.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Session.Add("ContactSearchCriteria", "EMail Like '%" & Replace(EMail.Text, "'", "''") & "%'")
            Response.Redirect("Contact.aspx")
        End If
bypass:
    End Sub

    ''' <summary>
    ''' Looks up the company chosen in CompanyDropDownList. Unlike the contact lookups, it leaves
    ''' ContactSearchCriteria and the contact lock alone, and resets the company grid's highlight
    ''' and paging instead.
    ''' </summary>
    Private Sub CompanyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompanyLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo bypass
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        SaveDirtyData()
        ' A single space is the list's blank entry. With no company chosen, no search criteria,
        ' lock or CompanyRedirect are set, yet the redirect below still runs.
        If CompanyDropDownList.SelectedItem.Text <> " " Then
            Session.Remove("CompanySearchCriteria")
            ' The stored criteria use a substring Like, while the query below needs an exact
            ' CompanyName match to find the ID to lock.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")
            Dim GetCompanyName As String = CompanyDropDownList.SelectedItem.Text
            Dim BizClass As Object
            BizClass = CreateObject("BizClass.NET")
            Dim objs As DataSet = BizClass.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(GetCompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID())
            If objs.Tables(0).Rows.Count > 0 Then
                Dim obj As DataRow = objs.Tables(0).Rows(0)
                ' The CompanyID field is read as a string and converted to Long on assignment, so
                ' a non-numeric value raises an error that falls under the Tracing rule.
                Dim CompanyID As Long = obj("CompanyID").ToString()
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CompanyID)
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")
            End If
            objs.Dispose()
            BizClass = Nothing
        End If
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        Session.Remove("HighlightedCompanyDatagridID")
        Session.Remove("CompanyPageIndex")
        ' With LDAP contacts enabled, the company name becomes a prefix filter on the Company
        ' attribute and the user goes to LDAPContact.aspx instead of Company.aspx. The company
        ' session values set above are still written.
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (Company=" & EscapeLdapFilterValue(CompanyDropDownList.SelectedItem.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Company.aspx")
        End If
bypass:
    End Sub
End Class
