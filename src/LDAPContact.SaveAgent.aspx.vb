Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class LDAPContact
    Inherits System.Web.UI.Page

    'Web control event handlers to action user events

#Region " Send the User to Main Screens "


    ''' <summary>
    ''' Sends the user back to the incident screen. First it clears the three session keys that hold
    ''' this grid's page index, highlighted contact and locked contact, so none of them carries
    ''' over.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        Session.Remove("LDAPContactPageIndex")
        ' The grid selection goes back to the first row at the same time as the matching session
        ' keys are removed.
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        
        ' Response.Redirect with only a URL ends the response by raising ThreadAbortException, so
        ' no code after it in the handler runs.
        Response.Redirect("Incident.aspx")
    End Sub


    ''' <summary>
    ''' Does the same cleanup as GoBack_Click, but the target comes from the "ConsolePage" session
    ''' value, which must already be set when this runs.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect(Session("ConsolePage"))
    End Sub


    ''' <summary>
    ''' There is no Handles clause, so this runs only if it is wired up elsewhere. It marks the
    ''' session with Priority1Redirect = "True", clears this grid's state, and then picks a search
    ''' page from the login type.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' HttpSessionState.Add overwrites an existing key anyway, so each Remove-then-Add pair
        ' simply replaces the value.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        ' Both comparisons run late-bound on the session object, and Or evaluates both. A missing
        ' LoginType compares as an empty string, so it falls through to Search.aspx.
        If Session("LoginType") = "Contact" Or _
              Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequestSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Looks up the CompanyID for the company chosen in the drop-down and stores it as
    ''' RecordLockCompanyID, along with a name filter, then opens Company.aspx. Any error jumps to
    ''' the same cleanup and redirect, so the user reaches the company page even when the lookup
    ''' fails.
    ''' </summary>
    Private Sub CompanyLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyLookup.Click

        On Error GoTo CompanyLookup_Error
        If Session("Tracing") = "False" Then GoTo SkipCompanyLookup_Trace
SkipCompanyLookup_Trace:

        'Look in the company fileif it is selected
        Dim rsCompanyLookup As New ADODB.Recordset
        Dim CompanyIDLookup As Long
        Dim CompanyNameSearch As String
        Dim CompanyNameLookup As Object
        Dim ResultsCompanyLookup As ADODB.Recordset
        Dim CompanyNameMatch As Boolean
        'Create an DLL object
        If CompanyDropDown.SelectedItem.Text <> " " Then
            Session.Remove("CompanySearchCriteria")
            ' The stored criterion is a substring match with single quotes doubled. For example,
            ' O'Brien Ltd becomes CompanyName Like '%O''Brien Ltd%'.
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "%'")
            CompanyNameSearch = CompanyDropDown.SelectedItem.Text
            CompanyNameLookup = CreateObject("EasyAccess.biz")
            ' The lookup itself is an exact name match that asks only for CompanyID, sorted by
            ' name. The session's login type, login ID and session ID are passed along with the
            ' query.
            ResultsCompanyLookup = CompanyNameLookup.EAGet("Company",
                                                         "CompanyID",
                                                         "CompanyName = '" & Replace(CompanyNameSearch, "'", "''") & "'",
                                                         9999,
                                                         "CompanyName Asc",
                                                         Session("LoginType"),
                                                         Session("LoginID"),
                                                         Session.SessionID)
            rsCompanyLookup = ResultsCompanyLookup
            ' Only the first matching row is used. When nothing matches, the earlier
            ' RecordLockCompanyID stays in the session unchanged.
            If rsCompanyLookup.EOF = False Then
                rsCompanyLookup.MoveFirst()
                ' A non-numeric or null CompanyID makes CLng raise, which sends control through
                ' the error label to the redirect.
                CompanyIDLookup = CLng(rsCompanyLookup.Fields("CompanyID").Value)
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", CLng(CompanyIDLookup))
            End If
            rsCompanyLookup.Close()
            CompanyNameLookup = Nothing
        End If
' The normal path and the error path both end here. CompanyInitialLoad is stored as the Boolean
' False, not as a string.
CompanyLookup_Resume:
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect("Company.aspx")
        ' Exit Sub keeps the normal path from falling into the error label below.
        Exit Sub

CompanyLookup_Error:
        GoTo CompanyLookup_Resume

    End Sub


#Region " Save Contact "
    ''' <summary>
    ''' Saves the form as an Agents row. It checks that a session exists and that the required
    ''' fields are filled, then, for a new record only, checks that the ID is not already taken.
    ''' Next it fills fixed slots of valueArray with "Column = value" strings and calls EASave to
    ''' insert (empty DBID) or EAUpdate to update. After an insert the new key is put into DBID, so
    ''' the next click updates the same row.
    ''' </summary>
    Private Sub SaveAgent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAgent.Click
        'Save the contact if one is entered

        On Error GoTo SaveAgent_Click_error

        If Session("Tracing") = "False" Then GoTo SkipSaveAgent_Click_Trace

SkipSaveAgent_Click_Trace:


        'Check to Ensure User Authorized.
        If Session("LoggedIn") Is Nothing Then
            ' The redirect raises ThreadAbortException. Under On Error GoTo that lands in the
            ' handler, which lets it pass without a message.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim SaveagentNewCheck As Boolean        'This is the Flag to signal when a New Record is being created
        Dim LookForAgentIDResult As Boolean     'Used to Store the Results of the AgentExist Test
        Dim LookForAgentID As String            'Store the AgentID to look for
        'Now check the AgentID so we don't have to GET if we don't have to
        'This is located in the Screen - we have to check it

        'Check the AgentID
        If DBID.Text = "" Then
            SaveagentNewCheck = True
        Else
            SaveagentNewCheck = False
        End If

        'Now check for a new AgentID and see if it is unique
        If ContactID.Text = "" Then
            ' Each message is a VBScript MsgBox block written into the ErrorMessage control. It
            ' shows when the page renders in the browser, titled with the MsgBoxTitle session
            ' value.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the ContactID which will be the AgentID.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'We need to check the rest of the fields.
        If FirstName.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the First Name of the Agent.   "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If LastName.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the Last Name of the Agent.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Phone.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the Phone Number of the Agent..  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Email.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please enter the E-Mail Address of the Agent.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'We need to check if the AgentID exist Or Add a new Agent
        'The way to do that is to look for a record with that AgentID or
        'Creating a record wtih that AgentID if it doesn't exist.
        'How we actually do this is we call the checkAgentExist Function
        Dim rsSaveAgent As New ADODB.Recordset 'declare the recordset
        Dim ResultsSaveAgent As ADODB.Recordset

        Dim SaveAgentLookup As Object 'this is the DLL object
        ' The ID is quote-doubled for the existence check, so O'Neil is sent as O''Neil.
        LookForAgentID = Replace(ContactID.Text, "'", "''") 'look for this agent

        ' Only inserts test for uniqueness. An update keeps its ID and skips this call.
        If DBID.Text = "" Or IsNothing(DBID.Text) Then 'if this is the insert process
            SaveAgentLookup = CreateObject("EasyAccess.biz")
            ' The COM result goes through CBool. A True result means the ID is taken and stops the
            ' save before anything is written.
            LookForAgentIDResult = CBool(SaveAgentLookup.checkAgentExists(LookForAgentID,
                                                                   0,
                                                                   Session("LoginType"),
                                                                   Session("LoginID"),
                                                                   Session.SessionID))
            SaveAgentLookup = Nothing
            If LookForAgentIDResult = True Then
                ' The entered ID goes through VBScriptStringText so that quotes or markup
                ' characters in it stay inside the MsgBox string literal.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""There is already an Agent LoginID of " & VBScriptStringText(ContactID.Text) & ". Please specify a unique LoginID.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' The array has 256 slots (0 to 255). Each assignment sits at a fixed index, and every
        ' slot not set below stays Nothing when the array is passed to EASave or EAUpdate.
        Dim valueArray(255) As Object
        ' And evaluates both sides, and only a single space counts as blank. An empty ContactID
        ' has already been rejected above.
        If Not IsNothing(ContactID.Text) And ContactID.Text <> " " Then

            valueArray(0) = "AgentID = '" & Replace(ContactID.Text, "'", "''") & "'"
        Else
            valueArray(0) = "AgentID = NULL"
        End If


        If Not IsNothing(FirstName.Text) And FirstName.Text <> " " Then

            ' Name joins first and last name with one space, so Ann and Lee give Name = 'Ann Lee'.
            ' Only FirstName is tested here.
            valueArray(1) = "Name = '" & Replace(FirstName.Text, "'", "''") & " " & Replace(LastName.Text, "'", "''") & "'"
        Else
            valueArray(1) = "Name = NULL"

        End If

        If Not IsNothing(Email.Text) And Email.Text <> " " Then
            valueArray(3) = "EMailAddress = '" & Replace(Email.Text, "'", "''") & "'"
        Else
            valueArray(3) = "EMailAddress = NULL"
        End If

        If Not IsNothing(Phone.Text) And Phone.Text <> " " Then
            valueArray(4) = "PhoneNumber = '" & Replace(Phone.Text, "'", "''") & "'"
        Else
            valueArray(4) = "PhoneNumber = NULL"
        End If


        ' When the password box holds the literal NotChanged, slot 7 stays Nothing and no
        ' AgentPassword assignment is sent.
        If Not IsNothing(Password) Then
            'Save it only if it has Changed.
            If Password.Text <> "NotChanged" Then
                valueArray(7) = "AgentPassword = '" & Replace(Password.Text, "'", "''") & "'"
            End If
        End If

        'Add State
        If Not IsNothing(State.SelectedItem) Then
            If Trim(State.SelectedItem.Text) <> "" Then
                valueArray(14) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
            Else
                valueArray(14) = "State = ''"
            End If

        Else
            valueArray(14) = "State = ''"
        End If
        'Add SLA
        If Not IsNothing(SLA.SelectedItem) Then
            If Trim(SLA.SelectedItem.Text) <> "" Then
                valueArray(15) = "SLA = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'"
            Else
                valueArray(15) = "SLA = ''"
            End If
        Else
            valueArray(15) = "SLA = ''"
        End If
        'Add Notification Method
        valueArray(18) = "NotificationMethod = 'E-Mail'"


        'Save the Fax Number
        If Not IsNothing(Fax.Text) And Fax.Text <> " " Then
            valueArray(22) = "FaxNumber = '" & Replace(Fax.Text, "'", "''") & "'"
        Else
            valueArray(22) = "FaxNumber = NULL"
        End If

        If Not IsNothing(LastName.Text) And LastName.Text <> " " Then
            valueArray(29) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        Else
            valueArray(29) = "LastName = NULL"
        End If

        If Not IsNothing(FirstName.Text) And FirstName.Text <> " " Then
            valueArray(31) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        Else
            valueArray(31) = "FirstName = NULL"
        End If


        If Not IsNothing(ZIP.Text) And ZIP.Text <> " " Then
            valueArray(34) = "Zip = '" & Replace(ZIP.Text, "'", "''") & "'"
        Else
            valueArray(34) = "Zip = NULL"
        End If

        If Not IsNothing(City.Text) And City.Text <> " " Then
            valueArray(35) = "City = '" & Replace(City.Text, "'", "''") & "'"
        Else
            valueArray(35) = "City = NULL"
        End If


        If Not IsNothing(Address.Text) And Address.Text <> " " Then
            valueArray(36) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        Else
            valueArray(36) = "Address = NULL"
        End If


        If Not IsNothing(Title.Text) And Title.Text <> " " Then
            valueArray(37) = "Title = '" & Replace(Title.Text, "'", "''") & "'"
        Else
            valueArray(37) = "Title = NULL"
        End If

        'Get the Company
        If Not IsNothing(Company.Text) Then
            If Trim(Company.Text) <> "" Then
                valueArray(38) = "Company = '" & Replace(Company.Text, "'", "''") & "'"
            Else
                valueArray(38) = "Company = ''"
            End If

        Else
            valueArray(38) = "Company = ''"
        End If

        'Save the Country
        If Not IsNothing(Country.Text) Then
            If Trim(Country.Text) <> "" Then
                valueArray(45) = "Country = '" & Replace(Country.Text, "'", "''") & "'"
            Else
                valueArray(45) = "Country = ''"
            End If
        Else
            valueArray(45) = "Country = ''"
        End If


        'Add the AgentStatus
        valueArray(50) = "AgentStatus = 'Available'"

        'Add the saving of the Create Date
        Dim dtNow As Date = System.DateTime.Now
        If DBID.Text = "" Then
            Dim valueDateNow As String
            If Trim(System.DateTime.Now).Length <> 0 And IsDate(System.DateTime.Now) = True Then
                valueDateNow = ""
                ' The string has no zero padding. Month 3, day 5 at 09:07:03 comes out after the
                ' year as -3-5 9:7:3, taken from the server's local clock.
                valueDateNow = (DateAndTime.Year(dtNow) & "-" & DateAndTime.Month(dtNow) & "-" & DateAndTime.Day(dtNow) & " " & DateAndTime.Hour(dtNow) & ":" & DateAndTime.Minute(dtNow) & ":" & DateAndTime.Second(dtNow))
                valueArray(46) = "CreateDate = '" & Trim(valueDateNow) & "'"
            End If
        End If

            Dim logid As String
            Dim ModifiedDate As String

            ModifiedDate = ""
            ModifiedDate = (DateAndTime.Year(dtNow) & "-" & DateAndTime.Month(dtNow) & "-" & DateAndTime.Day(dtNow) & " " & DateAndTime.Hour(dtNow) & ":" & DateAndTime.Minute(dtNow) & ":" & DateAndTime.Second(dtNow))
            ' Submitter is recorded only on insert. LastModifiedBy and LastModifiedDate are
            ' written on every save.
            If DBID.Text = "" Then valueArray(47) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            valueArray(48) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
            valueArray(49) = "LastModifiedDate = '" & Trim(ModifiedDate) & "'"


            Dim logAgentLookup As Object
            Dim ResultsLogAgent As Object
            logAgentLookup = CreateObject("EasyAccess.biz")
            ' An insert passes the table, its key column name and the array. An update also passes
            ' the DBID, a WHERE clause and the login ID.
            If DBID.Text = "" Then
            ResultsLogAgent = logAgentLookup.EASave("Agents",
                                                        "AgentIDInt",
                                                         valueArray,
                                                         Session("LoginType"),
                                                         Session("LoginID"),
                                                         Session.SessionID)
            Else
                ' The WHERE clause needs both the numeric key and the text ID to match the row.
                ' For example, DBID 42 with ID jdoe gives AgentIDInt = 42 And AgentID = 'jdoe'.
                ' Val drops trailing non-digits before CLng.
                ResultsLogAgent = logAgentLookup.EAUpdate(DBID.Text, "Agents", "AgentIDInt = " & CLng(Val(DBID.Text)) & " And AgentID = '" & Replace(ContactID.Text, "'", "''") & "'", Session("LoginID"), valueArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            logAgentLookup = Nothing
            ' EASave's return value becomes the record's key on the page, which switches later
            ' clicks to the update path.
            If DBID.Text = "" Then DBID.Text = ResultsLogAgent

SaveAgent_Click_resume:

        Exit Sub

SaveAgent_Click_error:
        ' The session-timeout redirect also lands here as ThreadAbortException. It is skipped so
        ' that a normal redirect shows no error box.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" The contact could not be saved.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
        GoTo SaveAgent_Click_resume


    End Sub

    ''' <summary>
    ''' Copies the shown contact's fields into SelectedContact* session keys, sets
    ''' AddContactToChange, and redirects to Change.aspx. Under On Error Resume Next a failing line
    ''' is skipped. For example, with no State selected, SelectedItem.Text fails after the Remove,
    ''' so SelectedContactState ends up absent.
    ''' </summary>
    Private Sub SelectContactForChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectContactForChange.Click
        'Pass the Contact back to change.aspx
        On Error Resume Next

        If ContactID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please select a Contact for the Change.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' This test always holds here, because an empty ContactID has already returned.
        If ContactID.Text <> "" Then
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
            Session.Remove("SelectedContactZip")
            Session.Add("SelectedContactZip", ZIP.Text)
            Session.Remove("SelectedContactDepartment")
            Session.Add("SelectedContactDepartment", Department.Text)
            Session.Remove("SelectedContactOffice")
            Session.Add("SelectedContactOffice", Office.Text)
            Session.Remove("SelectedContactTraderID")
            Session.Add("SelectedContactTraderID", TraderID.Text)
            Session.Remove("SelectedContactAlias")
            Session.Add("SelectedContactAlias", Aliasfield.Text)

        End If
        Session.Remove("AddContactToChange")
        ' The flag is stored as the Boolean True.
        Session.Add("AddContactToChange", True)
        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect("Change.aspx")

    End Sub

    ''' <summary>
    ''' Works the same way as the Change version but sets AddContactToTask and goes to Task.aspx.
    ''' Both write the same SelectedContact* keys, so the last one used wins.
    ''' </summary>
    Private Sub SelectContactForTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectContactForTask.Click
        'Pass the Contact back to Task.aspx
        On Error Resume Next

        If ContactID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox "" Please select a Contact for the Task.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If ContactID.Text <> "" Then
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
            Session.Remove("SelectedContactZip")
            Session.Add("SelectedContactZip", ZIP.Text)
            Session.Remove("SelectedContactDepartment")
            Session.Add("SelectedContactDepartment", Department.Text)
            Session.Remove("SelectedContactOffice")
            Session.Add("SelectedContactOffice", Office.Text)
            Session.Remove("SelectedContactTraderID")
            Session.Add("SelectedContactTraderID", TraderID.Text)
            Session.Remove("SelectedContactAlias")
            Session.Add("SelectedContactAlias", Aliasfield.Text)

        End If
        Session.Remove("AddContactToTask")
        Session.Add("AddContactToTask", True)
        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect("Task.aspx")

    End Sub

    ''' <summary>
    ''' Rewrites text so it can sit inside a double-quoted VBScript literal on the page. Quotes are
    ''' doubled, and &lt;, &gt;, &amp;, CR and LF become concatenated Chr calls. For example,
    ''' a"b&lt;c becomes a""b" &amp; Chr(60) &amp; "c. A Nothing value returns an empty string.
    ''' </summary>
    Private Shared Function VBScriptStringText(ByVal value As String) As String
        Dim result As New System.Text.StringBuilder()
        If value Is Nothing Then Return ""
        For Each ch As Char In value
            Select Case ch
                Case """"c
                    result.Append("""""")
                Case "<"c, ">"c, "&"c, ControlChars.Cr, ControlChars.Lf
                    ' AscW gives the character code (& is 38). Closing the literal, inserting the
                    ' Chr call and reopening it keeps the raw character out of the HTML.
                    result.Append(""" & Chr(" & AscW(ch).ToString() & ") & """)
                Case Else
                    result.Append(ch)
            End Select
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Clears this grid's session state like the other navigation handlers, then opens
    ''' HelpConsole.aspx.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Session.Remove("LDAPContactPageIndex")
        DataGrid1.SelectedIndex = 0
        Session.Remove("HighlightedLDAPContactID")
        Session.Remove("RecordlockLDAPContactID")
        Response.Redirect("HelpConsole.aspx")

    End Sub
#End Region

End Class
