Imports System.Data
Imports System.Data.SqlTypes
Imports System.Math
Imports System.MidpointRounding
Imports System.Data.SqlDbType
Imports FreeTextBoxControls
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Web.Security
Imports System.Web.HttpApplicationState
Imports System.Web.Caching.CacheItemPriority
Imports System.Web.UI

Partial Class Incident


    Inherits System.Web.UI.Page

    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
     

        ' Any error jumps to the empty ErrorHandler label, so a failure in SaveDirtyData ends the
        ' click with no message and no navigation. Only the exact string False in Tracing disables
        ' the handler; a missing value lets it run.
        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



    

        'Save data  
        SaveDirtyData()

        'Initialize incident search
        Session.Remove("OpenIncidentRedirect")
        ' Both search flags are set explicitly so a value left by the other link cannot carry
        ' over. Removing SearchDatagridPage drops any stored grid page.
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        Session.Remove("SearchDatagridPage")

        ' Redirect page to search page
        Response.Redirect("Search.aspx")

ErrorHandler:
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
          

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



    
        'Save data  
        SaveDirtyData()

        'Initialize incident search
        Session.Remove("Priority1Redirect")
        ' This mirrors LinkButton2 with the flags reversed: Priority1Redirect on and
        ' OpenIncidentRedirect off.
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")

        ' Redirect page to search page
        Response.Redirect("Search.aspx")

ErrorHandler:
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



        ' Unlike the other navigation handlers, this calls ClearDirtyData rather than
        ' SaveDirtyData before leaving the incident.
        ClearDirtyData()

        ' Flag the start of a new incident
        Session.Remove("StartNewIncident")
        ' The redirect targets this same page, and the StartNewIncident flag set here is what
        ' distinguishes the reload.
        Session.Add("StartNewIncident", "True")
        ' Redirect page to incident page
        Response.Redirect("Incident.aspx")

ErrorHandler:
    End Sub

    Private Sub ShowAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Response.Redirect("Audit.aspx")

    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click

        
        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



    
        'Save data  
        SaveDirtyData()

        'Redirect to Company page
        Response.Redirect("Company.aspx")

ErrorHandler:
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click

        
        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



   
        'Save data  
        SaveDirtyData()

        ' Only the exact value Enabled selects the LDAP page. Any other or missing value uses the
        ' database contact page.
        If Session("ContactViaLDAP") = "Enabled" Then
            'Redirect to LDAP Contact page
            Response.Redirect("LDAPContact.aspx")
        Else
            'Redirect to Contact page
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click


        ' ConsolePage must hold a URL. If it is missing, the redirect fails and the error handler
        ' ends the click without navigating.
        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



  
        'Save data  
        SaveDirtyData()
        'Redirect to configured page
        Response.Redirect(Session("ConsolePage"))

ErrorHandler:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklogs.Click


        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break




        'Save data  
        SaveDirtyData()
        'Redirect to Worklog page
        Response.Redirect("Worklog.aspx")

ErrorHandler:
    End Sub


    Private Sub Attach_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attach.Click

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break




        'Save data  
        SaveDirtyData()
        'Redirect to Attachments page
        Response.Redirect("Attachments.aspx")

ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break




        'Save data  
        SaveDirtyData()
        'Redirect to Audit page
        Response.Redirect("Audit.aspx")

ErrorHandler:
    End Sub


    Private Sub Associations_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break




        'Save data  
        SaveDirtyData()
        'Redirect to Incident Associations page
        Response.Redirect("IncidentAssociations.aspx")

ErrorHandler:
    End Sub

    ' Function Checks user's log permissions to open incident
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' Any runtime error, including a failed CreateObject or permission call, jumps to
        ' ErrorHandler and returns the default False. The same happens when Tracing is "False".
        ' Callers therefore treat both as a denial.
        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



        ' Set LDAP BO Rights to LDAP
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        ' With the line above, LDAP logins are checked against the shared rights of the LDAP-Agent
        ' or LDAP-Contact account, not against the individual login ID.
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        ' Declare active object

        Dim obj As Object

        ' Create instance of class

        obj = CreateObject("BizClass.NET")

        ' Call permission check method


        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Me.Session.SessionID)

        ' Destroy instance of object
        obj = Nothing

ErrorHandler:
    End Function
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click


        On Error GoTo ErrorHandler

        'Do not proceed if functionality is disabled or break



        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ' The message text is looked up in Application state under the user's language
            ' followed by the English sentence. A missing entry leaves the message box empty. The
            ' box is a client-side VBScript MsgBox written into the Literal.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Save data  
        SaveDirtyData()

        ' Check if a contact has been selected

        If Not IsNothing(ContactID.SelectedItem) Then

            ' A blank or whitespace-only value counts as no selection. The database criteria and
            ' lock ID are then left as they were.
            If Trim(ContactID.SelectedItem.Value) <> "" Then

                ' Clear highlighted datagrid id           
                Session.Remove("HighlightedContactDatagridID")

                ' Clear contact datagrid page
                Session.Remove("ContactPageIndex")

                ' Add datagrid type to session variable
                Session.Remove("ContactDatagridType")
                Session.Add("ContactDatagridType", "Contact")

                ' Build contact search criteria & add to session variable
                Session.Remove("ContactSearchCriteria")

                Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'")
                ' Instruct Contact page to redirect to record 
                Session.Remove("ContactRedirect")
                Session.Add("ContactRedirect", "True")
                ' The object is late bound by ProgID, so member names and argument order are
                ' checked only at run time.
                Dim obj As Object

                ' Create instance of class

                obj = CreateObject("BizClass.NET")

                ' Single quotes in the ID are doubled so they stay inside the SQL literal.
                Dim ds As DataSet = obj.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(ContactID.SelectedItem.Value, "'", "''") & "'", 9999, "Contact_ID Asc", Session("LoginType"), Session("LoginID"), Me.Session.SessionID)
                ' Only the first returned row is used. If none match, RecordLockContactID is not
                ' cleared and keeps any earlier value. A Nothing result or missing table raises an
                ' error, which ends the click without redirecting.
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim dr As DataRow = ds.Tables(0).Rows(0)
                    Session.Remove("RecordLockContactID")
                    Session.Add("RecordLockContactID", dr.Item("Contact_ID").ToString)
                End If
                ds.Dispose()

                obj = Nothing
            End If
        End If

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' With no selection the LDAP page is reached with no criteria, since the old value was
            ' removed above. The displayed text, not the item value, is matched as a
            ' sAMAccountName prefix.
            If (Not IsNothing(ContactID.SelectedItem)) Then
                Session.Add("LDAPContactSearchCriteria", "(& (sAMAccountName=" & EscapeLdapFilterValue(ContactID.SelectedItem.Text) & "*) )")
            End If

            ' Redirect page to LDAP contact page
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Redirect page to contact page
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:

    End Sub
    Private Sub FirstNameLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstNameLookup.Click

        On Error GoTo ErrorHandler

        'Do not proceed if functionality is disabled or break



        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'Save data  
        SaveDirtyData()

        ' Remove any existing linked IDs & names

        Session.Remove("ContactSearchCriteria")
        ' Cleared so that a RecordLockContactID left by an earlier contact selection does not
        ' carry into this search.
        Session.Remove("RecordLockContactID")
        ' Clear highlighted datagrid id           
        Session.Remove("HighlightedContactDatagridID")

        ' Clear contact datagrid page
        Session.Remove("ContactPageIndex")
        ' Add datagrid type to session variable
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        ' Instruct Contact page to redirect to record 
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        ' This flag is stored as the Boolean False, not as a string like ContactRedirect and the
        ' other flags here.
        Session.Add("ContactInitialLoad", False)

        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' The value is escaped but the trailing * is appended literally, making this a prefix
            ' match, while the database branch below matches the text anywhere. For example, Ann
            ' gives (& (givenname=Ann*) ) here and FirstName Like '%Ann%' there. An empty box
            ' matches every contact in both branches.
            Session.Add("LDAPContactSearchCriteria", "(& (givenname=" & EscapeLdapFilterValue(FirstName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Build contact search criteria & add to session variable
            Session.Add("ContactSearchCriteria", "FirstName Like '%" & Replace(FirstName.Text, "'", "''") & "%'")
            ' Redirect page to contact page
            Response.Redirect("Contact.aspx")
        End If

ErrorHandler:

    End Sub
    Private Sub LastNameLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LastNameLookup.Click

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'Save data  
        SaveDirtyData()


        ' Remove any existing linked IDs & names

        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        ' Clear highlighted datagrid id           
        Session.Remove("HighlightedContactDatagridID")
        ' Clear contact datagrid page
        Session.Remove("ContactPageIndex")
        ' Add datagrid type to session variable
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        ' Instruct Contact page to redirect to record 
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
  
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (sn=" & EscapeLdapFilterValue(LastName.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Build contact search criteria & add to session variable
            Session.Add("ContactSearchCriteria", "LastName Like '%" & Replace(LastName.Text, "'", "''") & "%'")
            ' Redirect page to contact page 
            Response.Redirect("Contact.aspx")
        End If
ErrorHandler:
    End Sub

    Private Sub PhoneLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PhoneLookup.Click

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'Save data  
        SaveDirtyData()
        ' Remove any existing linked IDs & names
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        ' Clear highlighted datagrid id           
        Session.Remove("HighlightedContactDatagridID")
        ' Clear contact datagrid page
        Session.Remove("ContactPageIndex")
        ' Add datagrid type to session variable
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        ' Instruct Contact page to redirect to record 
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (telephoneNumber=" & EscapeLdapFilterValue(Phone.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Build contact search criteria & add to session variable
            Session.Add("ContactSearchCriteria", "Phone Like '%" & Replace(Phone.Text, "'", "''") & "%'")

            ' Redirect page to contact page
            Response.Redirect("Contact.aspx")
        End If
ErrorHandler:
    End Sub
    Private Sub EMailLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EMailLookup.Click

        On Error GoTo ErrorHandler


        'Do not proceed if functionality is disabled or break



        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'Save data  
        SaveDirtyData()
        ' Remove any existing linked IDs & names
        Session.Remove("ContactSearchCriteria")
        Session.Remove("RecordLockContactID")
        ' Clear highlighted datagrid id           
        Session.Remove("HighlightedContactDatagridID")
        ' Clear contact datagrid page
        Session.Remove("ContactPageIndex")
        ' Add datagrid type to session variable
        Session.Remove("ContactDatagridType")
        Session.Add("ContactDatagridType", "Contact")
        ' Instruct Contact page to redirect to record 
        Session.Remove("ContactRedirect")
        Session.Add("ContactRedirect", "True")
        Session.Remove("ContactInitialLoad")
        Session.Add("ContactInitialLoad", False)
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            Session.Add("LDAPContactSearchCriteria", "(& (mail=" & EscapeLdapFilterValue(EMail.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            ' Build contact search criteria & add to session variable
            Session.Add("ContactSearchCriteria", "EMail Like '%" & Replace(EMail.Text, "'", "''") & "%'")

            ' Redirect page to contact page
            Response.Redirect("Contact.aspx")
        End If
ErrorHandler:
    End Sub

    Private Sub CompanyLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyLookup.Click

        On Error GoTo ErrorHandler

        Dim lCompanyID As Long
        Dim sCompanyName As String

        'Do not proceed if functionality is disabled or break




        'Check Permissions
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to view the Contact Management module.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'Save data  
        SaveDirtyData()

        ' A single-space item counts as no company chosen. An empty list leaves SelectedItem as
        ' Nothing, which raises an error and ends the click silently.
        If CompanyDropDownList.SelectedItem.Text <> " " Then

            ' Build company search criteria & add to session variable
            Session.Remove("CompanySearchCriteria")
            Session.Add("CompanySearchCriteria", "CompanyName Like '%" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "%'")

            sCompanyName = CompanyDropDownList.SelectedItem.Text

            Dim obj As Object

            ' Create instance of class

            obj = CreateObject("BizClass.NET")

            Dim ds As DataSet = obj.EAGet("Company", "CompanyID", "CompanyName = '" & Replace(sCompanyName, "'", "''") & "'", 9999, "CompanyName Asc", Session("LoginType"), Session("LoginID"), Me.Session.SessionID)
            ' When no company has this exact name, RecordLockCompanyID and CompanyRedirect keep
            ' whatever they held before.
            If ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                ' The first row of the exact-name match is used, while the search criteria above
                ' match any name containing the text. The column text is converted to Long, so a
                ' non-numeric ID raises an error and the page is not left.
                lCompanyID = dr.Item("CompanyID").ToString
                Session.Remove("RecordLockCompanyID")
                Session.Add("RecordLockCompanyID", lCompanyID)
                ' Instruct Company page to redirect to record 
                Session.Remove("CompanyRedirect")
                Session.Add("CompanyRedirect", "True")

            End If
            ds.Dispose()
            obj = Nothing

        End If

        ' These are set whether or not a company matched.
        Session.Remove("CompanyInitialLoad")
        Session.Add("CompanyInitialLoad", False)
        ' Add datagrid type to session variable
        Session.Remove("CompanyDatagridType")
        Session.Add("CompanyDatagridType", "Company")
        ' Clear highlighted datagrid id
        Session.Remove("HighlightedCompanyDatagridID")
        ' Clear company datagrid page
        Session.Remove("CompanyPageIndex")

        ' Redirect page to company page
        If Session("ContactViaLDAP") = "Enabled" Then
            Session.Remove("LDAPContactSearchCriteria")
            ' In LDAP mode the company name is matched as a prefix of the Company attribute on the
            ' LDAP contact page, and Company.aspx is not used.
            Session.Add("LDAPContactSearchCriteria", "(& (Company=" & EscapeLdapFilterValue(CompanyDropDownList.SelectedItem.Text) & "*) )")
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Company.aspx")
        End If
ErrorHandler:
    End Sub

    ' Escapes a value for use inside an LDAP search filter (RFC 4515)
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        ' A missing value yields an empty string, so the caller's filter becomes attribute=*,
        ' which matches every entry holding that attribute.
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        ' Each character is examined once, so an escaped backslash is never escaped again. For
        ' example, O(Brien)* becomes O\28Brien\29\2a. Other characters, including non-ASCII ones,
        ' pass through unchanged.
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


End Class
