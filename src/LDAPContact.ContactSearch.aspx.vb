' Searches an LDAP directory for contact entries, shows them in a paged DataGrid and hands a
' chosen contact on to other pages through session state. SearchContactButton_Click turns the
' filled-in form fields into an escaped LDAP filter and stores it under
' "LDAPContactSearchCriteria". BindData reads that filter back, runs the directory query through
' ADO and rebuilds and binds the grid columns. Paging and row clicks save the page index,
' highlighted row and record-lock contact key in session before they rebind or redirect. The
' navigation handlers clear those same keys before leaving, and permission checks and logout go
' through a late-bound COM business object.
Imports System.Web.UI.WebControls

Partial Public Class LDAPContact
    Inherits System.Web.UI.Page

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' Errors are trapped only when the Tracing session value is "False"; otherwise they
        ' propagate. A trapped error jumps to the label and the function returns False, the
        ' Boolean default.
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Renamed
        End If

        ' For LDAP logins, the login type string replaces the passed agent ID, so permissions are
        ' looked up per role rather than per user.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim biz As Object
        biz = CreateObject("EasyAccess.biz")
        ' The business object gets the login type, login ID and session ID along with the
        ' permission request.
        CheckPermissions = biz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing

Error_Renamed:

    End Function

    Function SetLoginView()

        ' Any error skips the remaining checks and leaves the buttons in whatever state they
        ' already had.
        On Error GoTo Error_Renamed

        If Session("LoginType") = "Contact" Then

        End If

        ' The order matters: the Modify check runs last, so a user with Modify but without Create
        ' still ends with SaveContactButton enabled. Single quotes in the login ID are doubled
        ' before it is passed.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") Then
            SaveContactButton.Enabled = False
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") Then
            DeleteContactButton.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") Then
            SaveContactButton.Enabled = True
        End If

Error_Renamed:

    End Function

    Private Sub Password_TextChanged(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) Handles Password.TextChanged

        ' The Remove then Add pattern, used throughout, replaces any earlier value stored under
        ' the key.
        Session.Remove("ContactPassword")
        Session.Add("ContactPassword", Password.Text)

    End Sub


    Private Sub DataGrid1_Paged(ByVal sender As Object, _
                                            ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        '   This sub handles the DataGrid1.PageIndexChanged event.  When the user
        '   clicks the Next or Previous buttons, the new page index is stored
        '   and the DataGrid is bound again.

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        ' The new index is kept in session so a later visit can come back to the same page.
        Session.Remove("LDAPContactPageIndex")
        Session.Add("LDAPContactPageIndex", DataGrid1.CurrentPageIndex)

        ' The saved highlight is a row index within a page, so it no longer applies once the page
        ' changes.
        Session.Remove("HighlightedLDAPContactID")

        BindData()
    End Sub

    Public Sub DataGrid1_Click(ByVal sender As Object, _
                                ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' "ContactID_Click" is the CommandName that BindData gives the Display Name button column.
        If e.CommandName = "ContactID_Click" Then

            Dim ContactID As String
            ' ItemIndex is the row's position on the current page, and DataKeys uses the same
            ' indexing, so this yields the clicked row's key.
            ContactID = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("HighlightedLDAPContactID")
            ' Both the on-page row index and the contact key are stored for the detail page, along
            ' with the current page index.
            Session.Add("HighlightedLDAPContactID", e.Item.ItemIndex)
            Session.Remove("RecordlockLDAPContactID")
            Session.Add("RecordlockLDAPContactID", ContactID)
            Session.Remove("LDAPContactPageIndex")
            Session.Add("LDAPContactPageIndex", DataGrid1.CurrentPageIndex)

            Response.Redirect("LDAPContact.aspx")

        End If

    End Sub


    Sub BindData()

        ' As in CheckPermissions, errors are trapped only when tracing is off. A trapped error
        ' jumps straight to the cleanup label.
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Renamed
        End If

        Dim Search As String

        If Not IsNothing(Session("LDAPContactSearchCriteria")) Then
            Search = Session("LDAPContactSearchCriteria")
        Else
            ' When no search has been stored yet, a fixed default filter is used instead.
            Search = "(cn=xxxxxxxx)"
        End If

        Dim Adoconnection As Object
        Adoconnection = CreateObject("AdoDb.Connection")

        ' ADsDSOObject is the ADSI OLE DB provider. It binds with the LDAP credentials held in
        ' session.
        Adoconnection.Provider = "ADsDSOObject"
        Adoconnection.Properties("User ID") = Session("LDAPUser")
        Adoconnection.Properties("Password") = Session("LDAPPassword")
        Adoconnection.Properties("Encrypt Password") = True

        Adoconnection.Open("ADs Provider")
        ' The flag is set only after Open succeeds, so the cleanup at the label closes the
        ' connection only when one was opened.
        Dim ConnectionOpen As Boolean = True

        Dim strQL As String

        If InStr(Session("LDAPServer"), "GC://") > 0 Then
            ' The query has the form <path>;filter;attributes. The filter ANDs person, contact or
            ' user objects, excludes computers and appends the user criteria. The regex removes
            ' whitespace before any parenthesis and after "(", "&", "|" or "!". For example, "(&
            ' (sn=Do*) (mail=a*)  )" becomes "(&(sn=Do*)(mail=a*))".
            strQL = "<" & Session("LDAPServer") & ">;(&(|(objectCategory=person)(objectClass=contact)(objectClass=User))(!(objectClass=computer))" & System.Text.RegularExpressions.Regex.Replace(Search, "\s+(?=[()])|(?<=[(&|!])\s+", "") & ");sAMAccountName,cn,mail,streetAddress,telephoneNumber"
        Else
            strQL = "<LDAP://" & Session("LDAPServer") & ">;(&(|(objectCategory=person)(objectClass=contact)(objectClass=User))(!(objectClass=computer))" & System.Text.RegularExpressions.Regex.Replace(Search, "\s+(?=[()])|(?<=[(&|!])\s+", "") & ");sAMAccountName,cn,mail,streetAddress,telephoneNumber"
        End If

        '   Execute the search
        '   ------------------
        Dim objRS, RecordCount

        objRS = Adoconnection.Execute(strQL)
        ' The recordset's own count is kept for the "of N Contacts Found" label, since the grid
        ' holds only one page.
        RecordCount = objRS.RecordCount

        '   Fill a DataSet with the query results
        '   -------------------------------------
        Dim Ds As DataSet
        Dim Oda As New OleDb.OleDbDataAdapter
        Ds = New DataSet()

        ' This OleDbDataAdapter.Fill overload copies the rows of the ADO recordset into a DataSet
        ' table named "Results".
        Oda.Fill(Ds, objRS, "Results")

        ' The columns are rebuilt on every bind, so they are cleared first to avoid appending a
        ' second set.
        DataGrid1.Columns.Clear()

        Dim Bc1 As New BoundColumn

        Dim Bc2 As New BoundColumn

        Dim Bc3 As New BoundColumn

        Dim Bc5 As New BoundColumn


        '   Bind the query results to the DataGrid Columns
        '   ----------------------------------------------

        Dim C_DisplayName As New ButtonColumn
        ' A button column makes each name clickable and raises the grid's item command, which
        ' DataGrid1_Click checks by CommandName.
        C_DisplayName.HeaderText = "Display Name"
        C_DisplayName.DataTextField = "cn"
        C_DisplayName.CommandName = "ContactID_Click"
        C_DisplayName.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(C_DisplayName)

        Bc1.HeaderText = "Contact ID"
        Bc1.DataField = "sAMAccountName"
        DataGrid1.Columns.Add(Bc1)

        Bc5.HeaderText = "E-Mail"
        Bc5.DataField = "mail"
        DataGrid1.Columns.Add(Bc5)

        Bc2.HeaderText = "Phone Number"
        Bc2.DataField = "telephoneNumber"
        DataGrid1.Columns.Add(Bc2)

        Bc3.HeaderText = "Address"
        Bc3.DataField = "streetAddress"
        DataGrid1.Columns.Add(Bc3)

        ' With 20 or fewer results there is only one page, so a page index saved from an
        ' earlier, larger search is reset to the first page.
        If RecordCount <= 20 Then
            DataGrid1.CurrentPageIndex = 0

        End If

        ' Tables(0) is the "Results" table filled above.
        DataGrid1.DataSource = Ds.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden and the count text is blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            ' The page number is shown 1-based, so index 0 reads as "Viewing Page 1 of N".
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            Dim Startrecord As Integer
            Dim EndRecord As Integer
            ' This assumes 20 rows per page. For example, page index 2 gives (3*20)-19 = 41, and
            ' with 7 rows on that page EndRecord is 41+7-1 = 47.
            Startrecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            EndRecord = (Startrecord + DataGrid1.Items.Count) - 1

            NumFoundLabel.Text = "Displaying " & Startrecord & "-" & EndRecord & " of " & RecordCount & " Contacts Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

Error_Renamed:
        ' Cleanup runs both after success and after a trapped error.
        If Not Oda Is Nothing Then Oda.Dispose()
        If ConnectionOpen Then Adoconnection.Close()

    End Sub

    Private Function EscapeLdapValue(ByVal Value As String) As String

        If Value Is Nothing Then
            Return Value
        End If

        ' The backslash is escaped first so that the backslashes added by the later replacements
        ' are not escaped again; for example, "a(b)" becomes "a\28b\29". The asterisk is left as
        ' is, so a typed "*" still acts as a wildcard.
        Return Value.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")

    End Function

    Private Sub SearchContactButton_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles SearchContactButton.Click

        '   This sub handles the SearchContactButton.Click event.  The search
        '   criteria are built from the filled-in fields and the DataGrid is bound.

        On Error GoTo Error_Renamed

        ' The old criteria are dropped first, so an error before the new ones are stored leaves no
        ' saved search behind.
        Session.Remove("LDAPContactSearchCriteria")

        Dim Op As String = "&"
        Dim Search As String
        Search = ""

        If ContactID.Text <> "" Then
            If Search = "" Then
                ' Each filled field adds a prefix match "(attribute=value*) " with a trailing
                ' space. For example, ContactID "jd" and LastName "Do" build "(sAMAccountName=jd*)
                ' (sn=Do*) ".
                Search = "(sAMAccountName=" & EscapeLdapValue(ContactID.Text) & "*) "
            Else
                Search = Search & "(sAMAccountName=" & EscapeLdapValue(ContactID.Text) & "*) "
            End If
        End If

        If Title.Text <> "" Then
            If Search = "" Then
                Search = "(cn=" & EscapeLdapValue(Title.Text) & "*) "
            Else
                Search = Search & "(cn=" & EscapeLdapValue(Title.Text) & "*) "
            End If
        End If

        If FirstName.Text <> "" Then
            If Search = "" Then
                Search = "(givenname=" & EscapeLdapValue(FirstName.Text) & "*) "
            Else
                Search = Search & "(givenname=" & EscapeLdapValue(FirstName.Text) & "*) "
            End If
        End If

        If LastName.Text <> "" Then
            If Search = "" Then
                Search = "(sn=" & EscapeLdapValue(LastName.Text) & "*) "
            Else
                Search = Search & "(sn=" & EscapeLdapValue(LastName.Text) & "*) "
            End If
        End If

        If Email.Text <> "" Then
            If Search = "" Then
                Search = "(mail=" & EscapeLdapValue(Email.Text) & "*) "
            Else
                Search = Search & "(mail=" & EscapeLdapValue(Email.Text) & "*) "
            End If
        End If

        ' A single space in the selected item's Value marks "no state chosen". The filter,
        ' however, uses the item's Text.
        If State.SelectedItem.Value <> " " Then
            If Search = "" Then
                Search = "(st=" & EscapeLdapValue(State.SelectedItem.Text) & "*) "
            Else
                Search = Search & "(st=" & EscapeLdapValue(State.SelectedItem.Text) & "*) "
            End If
        End If

        If Phone.Text <> "" Then
            If Search = "" Then
                Search = "(telephoneNumber=" & EscapeLdapValue(Phone.Text) & "*) "
            Else
                Search = Search & "(telephoneNumber=" & EscapeLdapValue(Phone.Text) & "*) "
            End If
        End If

        If Fax.Text <> "" Then
            If Search = "" Then
                Search = "(facsimileTelephoneNumber=" & EscapeLdapValue(Fax.Text) & "*) "
            Else
                Search = Search & "(facsimileTelephoneNumber=" & EscapeLdapValue(Fax.Text) & "*) "
            End If
        End If

        If City.Text <> "" Then
            If Search = "" Then
                Search = "(l=" & EscapeLdapValue(City.Text) & "*) "
            Else
                Search = Search & "(l=" & EscapeLdapValue(City.Text) & "*) "
            End If
        End If

        If Address.Text <> "" Then
            If Search = "" Then
                Search = "(streetAddress=" & EscapeLdapValue(Address.Text) & "*) "
            Else
                Search = Search & "(streetAddress=" & EscapeLdapValue(Address.Text) & "*) "
            End If
        End If


        If Country.Text <> "" Then
            If Search = "" Then
                Search = "(co=" & EscapeLdapValue(Country.Text) & "*) "
            Else
                Search = Search & "(co=" & EscapeLdapValue(Country.Text) & "*) "
            End If
        End If

        If Department.Text <> "" Then
            If Search = "" Then
                Search = "(department=" & EscapeLdapValue(Department.Text) & "*) "
            Else
                Search = Search & "(department=" & EscapeLdapValue(Department.Text) & "*) "
            End If
        End If

        If Aliasfield.Text <> "" Then
            If Search = "" Then
                Search = "(uid=" & EscapeLdapValue(Aliasfield.Text) & "*) "
            Else
                Search = Search & "(uid=" & EscapeLdapValue(Aliasfield.Text) & "*) "
            End If
        End If

        ' Company and Office are trimmed only for the emptiness test, so whitespace-only input is
        ' ignored but other values are sent untrimmed.
        If Trim(Company.Text) <> "" Then
            If Search = "" Then
                Search = "(Company=" & EscapeLdapValue(Company.Text) & "*) "
            Else
                Search = Search & "(Company=" & EscapeLdapValue(Company.Text) & "*) "
            End If
        End If

        If Trim(Office.Text) <> "" Then
            If Search = "" Then
                Search = "(physicalDeliveryOfficeName=" & EscapeLdapValue(Office.Text) & "*) "
            Else
                Search = Search & "(physicalDeliveryOfficeName=" & EscapeLdapValue(Office.Text) & "*) "
            End If
        End If


        ' With every field empty, the same kind of fixed default filter as in BindData is used.
        If Search = "" Then
            Search = "(cn=xxxxxxxxxx)"
        End If

        ' All clauses are wrapped in one AND. BindData strips the extra spaces added here.
        Search = "(& " & Search & " )"

        Session.Remove("LDAPContactSearchCriteria")
        Session.Add("LDAPContactSearchCriteria", Search)

        ' BindData reads the criteria back from session rather than taking them as an argument.
        BindData()

' Any error while building the filter skips the bind.
Error_Renamed:


    End Sub

    Private Sub LinkButton4_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs)

        ' The redirect happens only when a previous page was recorded; otherwise the click does
        ' nothing.
        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles Logout.Click

        ' Resume Next lets every step be attempted, so the session is abandoned and the redirect
        ' happens even if a business call fails.
        On Error Resume Next

        Dim strSQL As String

        ' The filter names lock records owned by this login, with single quotes doubled inside the
        ' quoted value.
        strSQL = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        '   Delete records in EATrans View, "RecordLock" that are Locked 
        '   by the Agent or Contact Logout.
        '   ------------------------------------------------------------
        Dim Blank, biz As Object
        biz = CreateObject("EasyAccess.biz")
        ' Removes the record locks this login holds.
        Blank = biz.EADelete("RecordLock", strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing

        '   Update AgentLoginStatus to Logged Out
        '   -------------------------------------
        Dim AgentLoginID As String
        AgentLoginID = Replace(Session("LoginID"), "'", "''")

        biz = CreateObject("EasyAccess.biz")
        ' Marks the login as "Logged Out". This runs before Session.Abandon because both calls
        ' read session values.
        Blank = biz.SaveAgentStatus(AgentLoginID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing

        Session.Abandon()
        Response.Redirect("Login.aspx")

Error_Renamed:

    End Sub


    Private Sub LinkButton2_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles LinkButton2.Click

        Session.Remove("OpenIncidentRedirect")
        ' The flag tells the destination page how it was reached. The paging, highlight and lock
        ' keys are then cleared so the next visit to this search starts fresh.
        Session.Add("OpenIncidentRedirect", "True")

        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")

        ' Contact logins, plain or LDAP, go to the service-request page; all other login types go
        ' to the agent search page.
        If (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect("ServiceRequestSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles LinkButton3.Click

        Session.Remove("StartNewIncident")
        ' Same pattern as LinkButton2 but for starting a new record: it sets a flag, clears the
        ' search state and routes by login type.
        Session.Add("StartNewIncident", "True")

        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")

        If (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles ChangeSettings.Click

        ' Clears the same search state as the other navigation handlers before leaving.
        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles ChangePassword.Click

        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect("ChangePassword.aspx")

    End Sub
    Private Sub SelectContact_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) Handles SelectContact.Click
        ' Resume Next means that a failure copying any field still lets the remaining fields, the
        ' flag and the redirect run.
        On Error Resume Next

        If ContactID.Text = "" Then
            ' The message is emitted as a client-side VBScript MsgBox through the ErrorMessage
            ' label, titled with a session value, and the handler stops.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please select a Contact for the Incident.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        If ContactID.Text <> "" Then
            ' Every form field is copied into its own "SelectedContact..." session key for the
            ' incident page to read.
            Session.Remove("SelectedContactID")
            Session.Add("SelectedContactID", ContactID.Text)
            Session.Remove("SelectedContactFirstName")
            Session.Add("SelectedContactFirstName", FirstName.Text)
            Session.Remove("SelectedContactLastName")
            Session.Add("SelectedContactLastName", LastName.Text)
            Session.Remove("SelectedContactEMail")
            Session.Add("SelectedContactEMail", Email.Text)
            Session.Remove("SelectedContactAddress")
            Session.Add("SelectedContactAddress", Address.Text)
            Session.Remove("SelectedContactPhone")
            Session.Add("SelectedContactPhone", Phone.Text)
            Session.Remove("SelectedContactCity")
            Session.Add("SelectedContactCity", City.Text)
            Session.Remove("SelectedContactState")
            Session.Add("SelectedContactState", State.SelectedItem.Text)
            Session.Remove("SelectedContactCompany")
            Session.Add("SelectedContactCompany", Company.Text)
            Session.Remove("SelectedContactDepartment")
            Session.Add("SelectedContactDepartment", Department.Text)
            Session.Remove("SelectedContactZip")
            Session.Add("SelectedContactZip", ZIP.Text)
            Session.Remove("SelectedContactOffice")
            Session.Add("SelectedContactOffice", Office.Text)
            Session.Remove("SelectedContactTraderID")
            Session.Add("SelectedContactTraderID", TraderID.Text)
            Session.Remove("SelectedContactAlias")
            Session.Add("SelectedContactAlias", Aliasfield.Text)

        End If

        Session.Remove("AddContactToIncident")
        ' The flag tells the incident page to attach the selected contact. The search state is
        ' cleared before redirecting.
        Session.Add("AddContactToIncident", True)

        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")

        Response.Redirect("Incident.aspx")
    End Sub

End Class
