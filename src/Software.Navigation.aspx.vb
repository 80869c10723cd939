' Navigation handlers for the software asset page. Each navigation button calls SaveDirtyData and
' then redirects, so pending edits are saved before the request ends. Permission checks,
' login-status lookups and recordset queries go through the EasyAccess.biz component, which is
' always passed the session's LoginType, LoginID and SessionID. Each handler installs its error
' handler only when Session("Tracing") is "False". Otherwise errors propagate normally. Changing
' the Tier1 product list rebuilds the dependent Tier2 version list and empties Tier3 and Tier4.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Util

Imports ADODB
Imports Microsoft.Win32
Imports System.Web.Mail
Imports System.Data.SqlClient

Partial Public Class Software
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Asks the component whether the agent holds PermissionType on EAModule. For LDAP logins, the
    ''' login type string replaces the agent ID, so the check applies to the shared LDAP identity
    ''' rather than to the individual. If an error is swallowed, the function returns its default of
    ''' False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' The jump to the empty handler is only armed when tracing is off, so with any other value
        ' a failure surfaces as an ordinary exception.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim RetVal As Boolean

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objConsole
        objConsole = CreateObject("EasyAccess.biz")
        RetVal = objConsole.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = RetVal
        objConsole = Nothing

        Exit Function

ErrorHandler:
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' *** Close the session ***
        Session.Abandon()

        ' *** Redirect to login page ***
        Response.Redirect("Login.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    ' *** Check that they have not logged out via multiple windows or the back button ***
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Checks the Agents table first and falls back to LDAPLogin only when no agent row exists.
        ' A missing row gives False, and a "Logged Out" status gives False. A DBNull status gives
        ' False for agents but True for LDAP logins, because the LDAP branch only rejects an
        ' explicit "Logged Out".
        Dim RetVal As Boolean
        Dim Agent As String

        ' Single quotes are doubled because the ID is concatenated into the SQL filter strings
        ' below. For example, O'Neil becomes O''Neil.
        Agent = Replace(Session("LoginID"), "'", "''")

        ' *** Get the status from the DB ***
        Dim objConsole
        objConsole = CreateObject("EasyAccess.biz")
        Dim rst As Recordset
        rst = objConsole.EAGet("Agents", "Status", "AgentID ='" & Agent & "'", 1, _
            "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' *** No record found ***
        If rst.EOF = True Then
            RetVal = False
            ' The first recordset is closed before the variable is reused for the LDAP query. The
            ' closing call below then closes whichever recordset is current.
            rst.Close()

            'Check LDAP table
            objConsole = Nothing
            objConsole = CreateObject("EasyAccess.biz")
            rst = objConsole.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Agent & "'", 1, _
                "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' *** No record found ***
            If rst.EOF = True Then
                RetVal = False

            Else
                ' AndAlso stops the string comparison from running against a DBNull value.
                If Not IsDBNull(rst.Fields("Status").Value) AndAlso rst.Fields("Status").Value = "Logged Out" Then
                    RetVal = False
                Else
                    RetVal = True
                End If

            End If
        Else
            rst.MoveFirst()
            If IsDBNull(rst.Fields("Status").Value) = True Then
                RetVal = False
            Else
                If rst.Fields("Status").Value = "Logged Out" Then
                    RetVal = False
                Else
                    RetVal = True
                End If
            End If
        End If

        rst.Close()
        objConsole = Nothing
        StillLoggedIn = RetVal

        Exit Function

ErrorHandler:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The save has to come before Response.Redirect, because the redirect ends the request and
        ' nothing after it runs.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        ' The target page comes from session state rather than a fixed URL.
        Response.Redirect(Session("ConsolePage"))

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareLicenses.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Financing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Financing.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareFinance.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareAssociations.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Opens the contact record of the selected assignee. It first fails fast on missing Contact
    ''' read permission. It then seeds the session keys the contact pages read for search, paging
    ''' and record locking, and redirects to either the LDAP or the database contact page.
    ''' </summary>
    Private Sub ViewAssigneeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewAssigneeProfile.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim rst As Recordset
        Dim objConsole

        ' *** Check permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' Shows a client-side VBScript message box. Its text is looked up in application state
            ' under a key built from the session language plus the English message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        ' With no selection or a blank value, no contact criteria or lock ID are set, but the
        ' redirect below still happens.
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Value) <> "" Then
                Session.Remove("HighlightedContactDatagridID")
                Session.Remove("ContactPageIndex")
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'")

                ' *** Redirect back to this page after the edit ***
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                ' *** Get the ID based on the passed in AgentID ***
                rst = New Recordset
                objConsole = CreateObject("EasyAccess.biz")
                ' Looks up the internal Contact_ID for the chosen ContactID. Only the first
                ' returned row is used, even though up to 9999 are allowed.
                rst = objConsole.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'", 9999, _
                "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If rst.EOF = False Then
                    rst.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    ' The lock key holds Contact_ID, which is a different column from the
                    ' ContactID used in the search criteria.
                    Session.Add("RecordLockContactID", rst.Fields("Contact_ID").Value)

                End If
                rst.Close()
                objConsole = Nothing
            End If
        End If

        If Session("ContactViaLDAP") = "Enabled" Then
            'LDAP Contact
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(AssignedTo.SelectedItem) Then
                ' Builds a prefix match on sAMAccountName from the item's display text. The text
                ' is escaped so filter metacharacters cannot change the query; for example, Smith
                ' gives (& (sAMAccountName=Smith*) ).
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(AssignedTo.SelectedItem.Text) & "*) )")
            End If
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub

ErrorHandler:
        ' Response.Redirect ends the page by throwing ThreadAbortException, which is not reported
        ' here. Other errors are shown in a VBScript literal: quotes are doubled and CR/LF become
        ' spaces so the literal stays on one line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Reloads the Tier2 version list for the product chosen in Tier1 and resets the lower tiers,
    ''' so no stale version, Tier3 or Tier4 choice survives a product change.
    ''' </summary>
    Private Sub Tier1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier1.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim rst As Recordset
        Dim objConsole
        Dim Field1

        ' A missing LoggedIn key means the session expired, so the user is sent back to login.
        If Session.Item("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        rst = New Recordset
        objConsole = CreateObject("EasyAccess.biz")
        ' With a non-blank Tier1 value, the filter accepts rows for the company chosen in the
        ' Company list or rows without a company. The other branch accepts only rows without a
        ' company. In both branches, because AND binds tighter than OR, the second alternative
        ' adds rows whose Company is a group the login belongs to, without the EAModule
        ' restriction.
        If Not IsNothing(Tier1.SelectedItem.Text) And Trim(Tier1.SelectedItem.Value).Length <> 0 Then

            rst = objConsole.EAGet("Categorizations", "Version", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & _
                Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company = '" & _
                Trim(Replace(Me.Company.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '') " & _
                " or ( Product = '" & _
                Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", _
                9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            rst = objConsole.EAGet("Categorizations", "Version", "(EAModule = 'Asset' or EAModule = '' or EAModule is Null) and Product = '" & _
            Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') " & _
             " or ( Product = '" & _
             Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", _
             9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If rst.EOF = False Then
            rst.MoveFirst()
        End If
        Field1 = Tier1.SelectedItem.Text

        Tier2.Items.Clear()
        Tier3.Items.Clear()
        Tier4.Items.Clear()

        ' The blank first entry leaves each tier with no version preselected.
        Tier2.Items.Add("")
        Tier3.Items.Add("")
        Tier4.Items.Add("")

        If rst.EOF = False Then
            Do While (rst.EOF = False)
                ' Each version string is used as both the text and the value of its list item.
                Tier2.Items.Add(New ListItem(rst.Fields("Version").Value, rst.Fields("Version").Value))
                rst.MoveNext()
            Loop
        End If

        rst.Close()
        objConsole = Nothing

        Exit Sub

ErrorHandler:
    End Sub


End Class
