' Code-behind for the asset page's navigation and menu actions: logging out, checking permissions
' and login status, moving to related asset, profile, console and contact pages, and refilling the
' categorization drop-downs. Every data access goes through a late-bound EasyAccess.biz object,
' which receives the session's LoginType, LoginID and SessionID with each call. Each handler that
' leaves the page calls SaveDirtyData before Response.Redirect, because the redirect ends the
' request and nothing after it runs. Error trapping is switched on only when Session("Tracing") is
' "False"; otherwise errors propagate.
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls

Partial Class Asset
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the business object's verdict for this permission and module. Falls through to the
    ''' ErrorHandler label with Err.Number 0 on success, which exits normally.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' For LDAP logins the literal login type replaces the agent ID, so permissions are checked
        ' for the LDAP role as a whole rather than for the individual user.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")

        CheckPermissions = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

ErrorHandler:
        If Err.Number = 0 Then
            Exit Function
        End If

    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' Resume Next lets the logout carry on to Session.Abandon and the redirect even if the
        ' lock delete or the status save fails.
        If Session("Tracing") = "False" Then On Error Resume Next

        ' Single quotes are doubled so a login ID such as O'Neil stays inside the SQL literal.
        ' This removes every record lock owned by the user.
        Dim tmpWhere As String = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        Dim bizObject As Object
        Dim ReturnCode As Object
        bizObject = CreateObject("EasyAccess.biz")
        ReturnCode = bizObject.EADelete("RecordLock", tmpWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        '-------------------------------------------------------------
        'flag the AgentID and LDAPLoginID records as being Logged Out
        '-------------------------------------------------------------
        bizObject = CreateObject("EasyAccess.biz")
        ReturnCode = bizObject.SaveLoginStatus(Session("LoginID"), Session("LoginIDPassword"), "Logged Out", Session.SessionID, Session("LoginType"))
        bizObject = Nothing

        Session.Abandon()

        Response.Redirect("Login.aspx")

ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Looks the user up in Agents first and only falls back to LDAPLogin when no agent row exists.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim tmpLoginID As String
        tmpLoginID = Replace(Session("LoginID"), "'", "''")

        'get status
        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        Dim RS As ADODB.Recordset
        RS = bizObject.EAGet("Agents", "Status", "AgentID ='" & tmpLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        'if still logged in
        If RS.EOF Then
            StillLoggedIn = False
            RS.Close()
            bizObject = Nothing

            '//////////////////////////////////////////////////////////////////
            'Get LDAPLogin Status
            '//////////////////////////////////////////////////////////////////
            bizObject = CreateObject("EasyAccess.biz")
            RS = bizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & tmpLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'if still logged in
            If RS.EOF Then
                StillLoggedIn = False
            Else
                ' In the LDAP row a Null status counts as logged in, because only a non-null
                ' "Logged Out" returns False.
                If Not IsDBNull(RS("Status").Value) AndAlso RS("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If


            '\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\
        Else
            '//////////////////////////////////////////////////////////////////
            'Get AgentID Status
            '//////////////////////////////////////////////////////////////////
            RS.MoveFirst()
            ' In the Agents row a Null status counts as logged out. Any non-null status other than
            ' "Logged Out", such as "Logged In", returns True.
            If IsDBNull(RS("Status").Value) Then
                StillLoggedIn = False
            Else
                If RS("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        RS.Close()
        bizObject = Nothing

ErrorHandler:
        If Err.Number = 0 Then
            Exit Function
        End If

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        ' The console target is read from session rather than fixed, so it can differ per user.
        Response.Redirect(Session("ConsolePage"))

ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("AssetComponents.aspx")

ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub

    Private Sub Financing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Financing.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("AssetFinance.aspx")

ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")

ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub

    Private Sub ViewAssigneeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewAssigneeProfile.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim bizObject As Object
        Dim RS As ADODB.Recordset

        'Verify that the user has permission to proceed
        'checks the LoginType and ID by default
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") Then
            ' The message text is looked up in application state, keyed by the session language
            ' prefixed to the English sentence.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveDirtyData()

        If Not IsNothing(AssignedTo.SelectedItem) Then
            ' A blank or missing assignee skips the contact setup but still redirects below.
            If Not Trim(AssignedTo.SelectedItem.Value) = "" Then


                'Remove highlight
                Session.Remove("HighlightedContactDatagridID")

                'GoTo the 1st page of the datagrid
                'Clear the pageindex and datagridtype values

                Session.Remove("ContactPageIndex")
                ' Clearing the page index and grid type first means the contact grid opens on its
                ' first page in Contact mode with a single-contact filter.
                Session.Remove("ContactDatagridType")

                'Add highlight
                Session.Add("ContactDatagridType", "Contact")
                Session.Remove("ContactSearchCriteria")
                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(Me.AssignedTo.SelectedItem.Value, "'", "''") & "'")
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")

                RS = New ADODB.RecordsetClass
                bizObject = CreateObject("EasyAccess.biz")
                ' Fetches the contact's internal Contact_ID for the lock key. Only the first
                ' matching row is used.
                RS = bizObject.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(Me.AssignedTo.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not RS.EOF Then
                    RS.MoveFirst()
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", RS("Contact_ID").Value)

                End If
                RS.Close()
                bizObject = Nothing
            End If
        End If

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            If Not IsNothing(AssignedTo.SelectedItem) Then
                ' The assignee's display text is escaped and then followed by a literal * to form
                ' a prefix match. For example, ab*c becomes (& (sAMAccountName=ab\2ac*) ), so only
                ' the appended asterisk acts as a wildcard.
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(Me.AssignedTo.SelectedItem.Text) & "*) )")

            End If
            Response.Redirect("LDAPContact.aspx")

        Else
            Response.Redirect("Contact.aspx")
        End If


ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

        ' Response.Redirect raises ThreadAbortException, so that exception is ignored here. For
        ' other errors, double quotes are doubled and CR/LF become spaces so the description stays
        ' a valid one-line VBScript string.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Escapes backslash, asterisk, parentheses and NUL as backslash-hex pairs so user text cannot
    ''' change an LDAP filter's structure. For example, a(b) becomes a\28b\29. Nothing yields an
    ''' empty string.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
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
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub Tier1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier1.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A missing LoggedIn entry means the session expired, so the user is sent to login with a
        ' timeout flag.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        Dim Trans As Object
        Dim RS As ADODB.Recordset = New ADODB.RecordsetClass

        Trans = CreateObject("EasyAccess.biz")
        ' When a company is chosen, versions come from rows for this product that are Asset-module
        ' or module-less and belong to the chosen company or to none, plus rows for this product
        ' owned by any group the user belongs to.
        If Not IsNothing(Tier1.SelectedItem.Text) And Not Trim(Tier1.SelectedItem.Value).Length = 0 Then 'if a product was selected
            ' Group By Version returns each version once, and the list is ordered ascending.
            RS = Trans.EAGet("Categorizations", "Version", "(EAModule = '" & "Asset" & "' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(Company.SelectedItem.Text, "'", "''")) & "' or Company is NULL or Company = '')  or ( Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) Group By Version", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' With no company value, only company-less rows and the user's group rows qualify.
            RS = Trans.EAGet("Categorizations", "Version", "(EAModule = '" & "Asset" & "' or EAModule = '' or EAModule is Null) and Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Tier1.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'))) Group By Version", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If Not RS.EOF Then
            RS.MoveFirst()
        End If

        Dim current_tier1 As Object
        current_tier1 = Tier1.SelectedItem.Text
        Tier2.Items.Clear()
        Tier3.Items.Clear()
        Tier4.Items.Clear()
        ' Every lower tier is cleared and given a leading blank entry, so picking a new product
        ' never leaves stale Version or deeper choices.
        Tier2.Items.Add("")
        Tier3.Items.Add("")
        Tier4.Items.Add("")
        If Not RS.EOF Then
            Do While Not RS.EOF
                'Fill tier2 ddl
                Tier2.Items.Add(New ListItem(RS("Version").Value, RS("Version").Value))

                'Go to next categorization
                RS.MoveNext()
            Loop
        End If
        RS.Close()
        Trans = Nothing

        'Set focus after dynamic postback
        SetFocus(Tier2)


ErrorHandler:
        If Err.Number = 0 Then
            Exit Sub
        End If

    End Sub

End Class
