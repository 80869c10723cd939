Public Partial Class ChangeContactProfile
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on the page's Init event, before Page_Load, and only calls the empty designer
    ''' InitializeComponent routine.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, including postbacks. It applies the session locale and remembers
    ''' where the user came from. It fills the language and state lists once, then translates the
    ''' captions. Only on the first GET does it copy the logged-in contact's stored record into the
    ''' form, so that on postback the user's edits survive for SaveSettings_Click to read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The handler is armed only when the session's Tracing value is exactly "False". A runtime
        ' error then jumps to EndPage and the rest of the load is skipped. Otherwise the error
        ' propagates.
        If Session("Tracing") = "False" Then
            On Error GoTo EndPage
        End If

        ' The culture is switched only when a stored LCID exists and is non-zero, so a missing or
        ' 0 value keeps the session's current locale for date and number formatting.
        If Not IsNothing(Session.Item("LCID")) Then
            If Not Session.Item("LCID") = 0 Then
                Session.LCID = Session.Item("LCID")
            End If
        End If

        Dim Command1 As ADODB.Command
        Dim recSet As New ADODB.Recordset
        Dim myEasyAccess

        If Not Page.IsPostBack Then
            ' The paths are compared case-insensitively. When this page posts to itself or
            ' redirects to itself (as SaveSettings_Click does), the referrer path equals this
            ' page's path, so the existing LastPage is kept. Example: coming from Search.aspx
            ' stores that URL, and after a save the GoBack button still returns there. With no
            ' referrer at all, LastPage is removed.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                If Not IsNothing(Request.UrlReferrer) Then Session.Add("LastPage", Request.UrlReferrer.ToString)
            End If
        End If

        ' The list is filled only while it is empty, so view state keeps it from being rebuilt on
        ' postback. Index 0 is a blank placeholder that Page_Load may later overwrite with the
        ' stored SLAName.
        If SLA.Items.Count < 1 Then
            SLA.Items.Add("") 'suggestion
            SLA.Items.Add("English") 'suggestion
            SLA.Items.Add("Français") 'suggestion
            If Session("Spanish") = True Then
                SLA.Items.Add("Español")
            End If
        End If

        ' Index 0 is a single-space placeholder. Each row from getStates is then added with text
        ' "ShortName - State" and value ShortName, so a row with ShortName "ON" and State
        ' "Ontario" shows "ON - Ontario" and saves "ON".
        If State.Items.Count < 1 Then
            State.Items.Add(" ") 'suggestion

            'First pull in a list of states (1.5)
            myEasyAccess = CreateObject("EasyAccess.biz")
            recSet = myEasyAccess.getStates(Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID) 'suggestion
            ' MoveFirst is called only when the recordset has rows. On an empty result the loop
            ' below never runs and the list holds only the placeholder.
            If Not recSet.EOF Then recSet.MoveFirst() 'suggestion
            Do While Not recSet.EOF
                State.Items.Add(New System.Web.UI.WebControls.ListItem(recSet.Fields("ShortName").Value & " - " & recSet.Fields("State").Value, recSet.Fields("ShortName").Value))
                recSet.MoveNext()
            Loop

            recSet.Close()
            myEasyAccess = Nothing
        End If

        ' Translate runs on every load whose Language is not exactly "English", postbacks
        ' included, so all captions come from Application state rather than the markup.
        If Session.Item("Language") <> "English" Then Translate()
        'This section files in the fields when landing on the page (3.0)
        Dim myKey

        ' Single quotes are doubled because the key is embedded between quotes in the filter
        ' string below. Example: O'Neil becomes O''Neil.
        If Not IsNothing(Session.Item("LoginID")) Then myKey = Replace(Session.Item("LoginID"), "'", "''")
        ' Both conditions are required: a logged-in session, and a first load rather than a
        ' postback, so typed changes are never overwritten before a save.
        If Not myKey Is Nothing And Not Page.IsPostBack Then
            myEasyAccess = CreateObject("EasyAccess.biz") '1.5
            ' Reads every column of Contact rows whose ContactID matches the login, sorted by
            ' LastName. Only the first returned row is used to fill the form.
            recSet = myEasyAccess.EAGet("Contact", "*", "ContactID = '" & myKey & "'", 9999, "LastName Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID) '3.0
            ' With no matching contact the recordset is closed and the form stays empty, and the
            ' masked password and ContactPassword marker are not set.
            If recSet.EOF Then recSet.Close() : Exit Sub 'suggestion

            If Not IsDBNull(recSet.Fields("FirstName").Value) Then FirstName.Text = recSet.Fields("FirstName").Value
            If Not IsDBNull(recSet.Fields("LastName").Value) Then LastName.Text = recSet.Fields("LastName").Value
            ' The dropdown is reduced to the single stored company name, so SaveSettings_Click
            ' sends back that same name as the selected item.
            If Not IsDBNull(recSet.Fields("CompanyName").Value) Then
                CompanyDropDown.Items.Clear()
                CompanyDropDown.Items.Add(recSet.Fields("CompanyName").Value) 'bug (it was just text.value)
            End If
            If Not IsDBNull(recSet.Fields("Phone").Value) Then Phone.Text = recSet.Fields("Phone").Value
            If Not IsDBNull(recSet.Fields("Comments").Value) Then Notes.Text = recSet.Fields("Comments").Value
            If Not IsDBNull(recSet.Fields("StreetAddress").Value) Then Address.Text = recSet.Fields("StreetAddress").Value
            ' The blank placeholder at index 0 takes the stored name and is selected, so a value
            ' outside the fixed list still shows and saves. A stored "Français" makes index 0 and
            ' index 2 both read "Français".
            If Not IsDBNull(recSet.Fields("SLAName").Value) Then
                SLA.SelectedIndex = 0
                SLA.Items(0).Text = recSet.Fields("SLAName").Value
            End If
            If Not IsDBNull(recSet.Fields("City").Value) Then City.Text = recSet.Fields("City").Value
            ' Both text and value of the placeholder become the raw stored code, and it is
            ' selected. A stored "ON" shows as "ON", not "ON - Ontario", and SaveSettings_Click
            ' writes the value "ON" back unchanged.
            If Not IsDBNull(recSet.Fields("StateProv").Value) Then
                State.Items(0).Text = recSet.Fields("StateProv").Value 'Test - This may not be working but was the current workaround as of 10/8/08
                State.Items(0).Value = recSet.Fields("StateProv").Value
                State.SelectedIndex = 0
            End If
            If Not IsDBNull(recSet.Fields("PCode").Value) Then ZIP.Text = recSet.Fields("PCode").Value
            If Not IsDBNull(recSet.Fields("ContactID").Value) Then ContactID.Text = recSet.Fields("ContactID").Value
            If Not IsDBNull(recSet.Fields("Fax").Value) Then Fax.Text = recSet.Fields("Fax").Value
            If Not IsDBNull(recSet.Fields("Country").Value) Then Country.Text = recSet.Fields("Country").Value
            If Not IsDBNull(recSet.Fields("Pager").Value) Then Pager.Text = recSet.Fields("Pager").Value
            If Not IsDBNull(recSet.Fields("Email").Value) Then Email.Text = recSet.Fields("Email").Value
            If Not IsDBNull(recSet.Fields("Workstation").Value) Then Workstation.Text = recSet.Fields("Workstation").Value
            If Not IsDBNull(recSet.Fields("Title").Value) Then Title.Text = recSet.Fields("Title").Value
            ' Only a display mask; SaveSettings_Click never puts Password into the update array.
            Password.Text = "**********"

            ' Remove before Add keeps a single ContactPassword entry whatever the previous request
            ' left there.
            Session.Remove("ContactPassword")
            Session.Add("ContactPassword", "Not Changed")
            If Not IsDBNull(recSet.Fields("Role").Value) Then Role.Text = recSet.Fields("Role").Value
            ' DBID carries the numeric contact_ID. SaveSettings_Click converts it to Long both for
            ' the Contact_ID entry and for the record id passed to EAUpdate.
            If Not IsDBNull(recSet.Fields("contact_ID").Value) Then DBID.Text = recSet.Fields("contact_ID").Value

            recSet.Close()
            myEasyAccess = Nothing

        End If
' Reached both when loading ends normally and when an armed error handler jumps here.
EndPage:
    End Sub
    ''' <summary>
    ''' Each caption is read from Application state under the key "&lt;Language&gt; &lt;English
    ''' caption&gt;", so Language "Français" looks up "Français Save Profile". A key absent from
    ''' Application state yields Nothing, leaving that control's text blank.
    ''' </summary>
    Private Sub Translate()
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        LinkButton2.Text = Application.Item(Session.Item("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session.Item("Language") & " Priority 1 Incidents")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")
        GoBack.Text = Application.Item(Session.Item("Language") & " Go Back")
        ChangeSettingsLabel.Text = Application.Item(Session.Item("Language") & " Change Contact Profile")
        ContactIDLabel.Text = Application.Item(Session.Item("Language") & " Login ID")
        FirstNameLabel.Text = Application.Item(Session.Item("Language") & " First Name")
        LastNameLabel.Text = Application.Item(Session.Item("Language") & " Last Name")
        Label4.Text = Application.Item(Session.Item("Language") & " Email")
        Label3.Text = Application.Item(Session.Item("Language") & " Phone")
        PagerLabel.Text = Application.Item(Session.Item("Language") & " Pager")
        FaxLabel.Text = Application.Item(Session.Item("Language") & " Fax")
        Label5.Text = Application.Item(Session.Item("Language") & " Password")
        TitleLabel.Text = Application.Item(Session.Item("Language") & " Title")
        RoleLabel.Text = Application.Item(Session.Item("Language") & " Role")
        Workstationlabel.Text = Application.Item(Session.Item("Language") & " Workstation")
        Label6.Text = Application.Item(Session.Item("Language") & " Language")
        CompanyLabel.Text = Application.Item(Session.Item("Language") & " Company")
        AddressLabel.Text = Application.Item(Session.Item("Language") & " Address")
        CityLabel.Text = Application.Item(Session.Item("Language") & " City")
        StateProvLabel.Text = Application.Item(Session.Item("Language") & " State")
        SaveSettings.Text = Application.Item(Session.Item("Language") & " Save Profile")
        ZipLabel.Text = Application.Item(Session.Item("Language") & " Zip")
        CountryLabel.Text = Application.Item(Session.Item("Language") & " Country")
    End Sub
    ''' <summary>
    ''' The handler here is armed when Tracing is "True", the opposite condition from Page_Load, and
    ''' the label simply ends the method.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "True" Then
            On Error GoTo ErrorHandler
        End If
        'Send the contact to the change password page
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Sets the OpenIncidentRedirect flag for the next page. Login types "Contact" and
    ''' "LDAP-Contact" go to ContactSearch.aspx and every other login type goes to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx") 'suggestion - Was ContactSearch page before
        Else
            Response.Redirect("Search.aspx") 'suggestion - Was ContactSearch page before


        End If
    End Sub
    ''' <summary>
    ''' Same routing as LinkButton2_Click, but it leaves the Priority1Redirect flag instead.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        Session.Remove("Priority1Redirect")
        'This will bring up the incidents assigned to you page
        Session.Add("Priority1Redirect", "True")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx") 'suggestion - Was ContactSearch page before
        Else
            Response.Redirect("Search.aspx") 'suggestion - Was ContactSearch page before


        End If
    End Sub
    ''' <summary>
    ''' Remove then Add keeps one StartNewIncident flag. Contact logins are sent to
    ''' ServiceRequest.aspx and all others to Incident.aspx.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        'Redirect to the appropriate Incident/ServiceRequest page based on the login type (2.5)
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session.Item("LoginType") = "Contact" Or Session.Item("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")


        End If
    End Sub

    ''' <summary>
    ''' Only the exact login type "Contact" is stopped, so an "LDAP-Contact" login continues to
    ''' ChangeSettings.aspx. The message is a VBScript MsgBox block written into the ErrorMessage
    ''' control and shown by the browser.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session.Item("LoginType") = "Contact" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Only Agents can change their profile") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Response.Redirect("ChangeSettings.aspx")
    End Sub
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        ' When no LastPage was recorded, the click does nothing and the page simply re-renders.
        If Not IsNothing(Session.Item("LastPage")) Then Response.Redirect(Session.Item("LastPage"))
    End Sub
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "True" Then
            On Error GoTo ErrorHandler
        End If
        ' The session is abandoned before redirecting, so Login.aspx starts a fresh session.
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The target comes from the session's ConsolePage entry rather than a fixed page.
        Response.Redirect(Session.Item("ConsolePage"))
    End Sub
    ''' <summary>
    ''' Checks the required fields first, then builds one "Column = 'value'" string per column into
    ''' a fixed array and passes it to EAUpdate with the numeric record id and a ContactID filter.
    ''' It then resets the session language from the SLA list and reloads this page, so the form and
    ''' captions are rebuilt from the saved data.
    ''' </summary>
    Private Sub SaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim UsersFirstName As String
        Dim UsersLastName As String
        Dim myKey As String
        ' Declares slots 0 to 255. Only slots 0 to 15 and 17 to 19 are filled, and the rest, slot
        ' 16 included, stay Nothing.
        Dim Array(255) As Object
        Dim recSet As New ADODB.Recordset 'suggestion 
        Dim myEasyAccess
        Dim myReturn
        Dim myPhone As String
        Dim DBIDValue As Long 'suggestion
        Dim myFilter As String

        ' Checks run in the order ContactID, first name, last name, phone, e-mail, and the first
        ' empty field shows its message and stops the save.
        If ContactID.Text = "" Then 'suggestion - Swapped script position
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the ContactID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If FirstName.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the First Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If LastName.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Last Name of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Phone.Text = "" Then 'suggestion - This was in the 1.5 release but is absent.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Phone Number of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Email.Text = "" Then 'suggestion - This was in the 1.5 release but is absent.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the E-Mail Address of the Contact.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        UsersFirstName = FirstName.Text
        UsersLastName = LastName.Text
        myPhone = Phone.Text

        'Modified the logic here to build the fields arrays in v1.5
        myKey = ContactID.Text
        If Not ContactID.Text = "" Then
            ' Every text column follows this pattern: quotes are doubled and the value is wrapped
            ' in quotes. An empty box produces "Column = ''", which blanks the stored value.
            ' Example: an address of 12 O'Hara St becomes StreetAddress = '12 O''Hara St'.
            Array(0) = "ContactID = '" & Replace(ContactID.Text, "'", "''") & "'"
        Else
            Array(0) = "ContactID = ''"
        End If

        If Not FirstName.Text = "" Then
            Array(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(1) = "FirstName = ''"
        End If

        If Not LastName.Text = "" Then
            Array(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(2) = "LastName = ''"
        End If

        ' With no selected item, or a blank selected text, an empty company name is sent.
        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            If Not CompanyDropDown.SelectedItem.Text = "" Then
                Array(3) = "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Text, "'", "''") & "'" 'suggestion
            Else
                Array(3) = "CompanyName = ''"
            End If
        Else
            Array(3) = "CompanyName = ''"
        End If

        If Not Address.Text = "" Then
            Array(4) = "StreetAddress = '" & Replace(Address.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(4) = "StreetAddress = ''"
        End If

        If Not IsNothing(SLA.SelectedItem) Then
            If Not SLA.SelectedItem.Text = "" Then
                Array(5) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'" 'suggestion
            Else
                Array(5) = "SLAName = ''"
            End If
        Else
            Array(5) = "SLAName = ''"
        End If

        If Not City.Text = "" Then
            Array(6) = "City = '" & Replace(City.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(6) = "City = ''"
        End If

        ' The test looks at the text but the value is stored. Because the placeholder's text is a
        ' single space rather than empty, choosing it sends StateProv = ' '.
        If Not IsNothing(State.SelectedItem) Then
            If Not State.SelectedItem.Text = "" Then
                Array(7) = "StateProv = '" & Replace(State.SelectedItem.Value, "'", "''") & "'" 'suggestion
            Else
                Array(7) = "StateProv = ''"
            End If
        Else
            Array(7) = "StateProv = ''"
        End If

        If Not Country.Text = "" Then
            Array(8) = "Country = '" & Replace(Country.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(8) = "Country = ''"
        End If

        If Not ZIP.Text = "" Then
            Array(9) = "PCode = '" & Replace(ZIP.Text, "'", "''") & "'"
        Else
            Array(9) = "PCode = ''"
        End If

        If Not DBID.Text = "" Then
            ' Contact_ID is numeric, so it is written unquoted through CLng. A non-numeric DBID
            ' raises an error that reaches ErrorHandler only when it is armed. An empty DBID
            ' leaves an empty string in slot 10.
            Array(10) = "Contact_ID = " & CLng(DBID.Text)
        Else
            Array(10) = ""
        End If

        If Not Phone.Text = "" Then
            Array(11) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
        Else
            Array(11) = "Phone = ''"
        End If

        If Not Fax.Text = "" Then
            Array(12) = "Fax = '" & Replace(Fax.Text, "'", "''") & "'"
        Else
            Array(12) = "Fax = ''"
        End If

        If Not Pager.Text = "" Then
            Array(13) = "Pager = '" & Replace(Pager.Text, "'", "''") & "'"
        Else
            Array(13) = "Pager = ''"
        End If

        If Not Email.Text = "" Then
            Array(14) = "EMail = '" & Replace(Email.Text, "'", "''") & "'"
        Else
            Array(14) = "EMail = ''"
        End If

        If Not Notes.Text = "" Then
            Array(15) = "Comments = '" & Replace(Notes.Text, "'", "''") & "'"
        Else
            Array(15) = "Comments = ''"
        End If

        If Not Title.Text = "" Then
            Array(17) = "Title = '" & Replace(Title.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(17) = "Title = ''"
        End If

        If Not Workstation.Text = "" Then 'suggestion
            Array(18) = "Workstation = '" & Replace(Workstation.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(18) = "Workstation = ''"
        End If

        If Not Role.Text = "" Then
            Array(19) = "Role = '" & Replace(Role.Text, "'", "''") & "'" 'suggestion 'bug
        Else
            Array(19) = "Role = ''"
        End If

        ' The filter targets the ContactID typed in the form, while myKey now holds the session
        ' LoginID rather than the form value.
        myFilter = "ContactID = '" & Replace(ContactID.Text, "'", "''") & "'" 'suggestion
        myKey = Session.Item("LoginID") 'suggestion
        ' Implicit conversion to Long. An empty or non-numeric DBID throws here, before EAUpdate
        ' is called.
        DBIDValue = DBID.Text
        myEasyAccess = CreateObject("EasyAccess.biz") '1.5 'suggestion (placement)
        ' Passes the record id, the table name, the filter, the login key, the whole 256-slot
        ' array and the session identity to the business object in that order.
        myReturn = myEasyAccess.EAUpdate(DBIDValue, "Contact", myFilter, myKey, Array, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID) '3.0

        myEasyAccess = Nothing 'suggestion (placement)

        Password.Text = "**********" 'suggestion 'bug - By not clearing it, if the save failed or did not take out password would be blanked out on screen and would look like a fail even though it wouldn't save because of the **'s.
        Session.Remove("Language")
        ' A blank language is English, as on the agent's profile page.
        If Not IsNothing(SLA.SelectedItem) AndAlso Trim(SLA.SelectedItem.Text) <> "" Then
            ' The new language takes effect on the reload below, where Page_Load runs Translate
            ' for any value other than "English". Choosing "Español" stores "Español".
            Session.Add("Language", SLA.SelectedItem.Text)
        Else
            Session.Add("Language", "English")
        End If
        ' Reloading this page refreshes the form from the database on a first GET. Because the
        ' referrer is this page, LastPage is kept for GoBack.
        Response.Redirect("ChangeContactProfile.aspx") 'Test
ErrorHandler:
        ' Response.Redirect ends the request with a ThreadAbortException, which is skipped here so
        ' a successful save shows no message. Any other error shows its description.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Sends the user to HelpConsole.aspx without checking login type or session state.
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
