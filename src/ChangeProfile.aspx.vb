Imports System

Imports System.Data.SqlClient

Imports ADODB

Imports System.IO

Imports System.IO.Directory


Imports System.Web

Imports System.Web.UI

Imports System.Web.UI.WebControls

''' <summary>
''' Shows the signed-in agent's profile from the Agents table and saves edits back to it through the
''' COM object created as "EasyAccess.biz", which performs every read, update and permission check.
''' On the first request, Page_Load fills the fixed lists, remembers the referring page, translates
''' the captions and loads the agent's record plus its group and permission lists.
''' SaveSettings_Click looks up the agent's numeric key, sends the edited columns to EAUpdate and
''' redirects back here so the saved values are reloaded. The other handlers check permissions or
''' set session flags before redirecting, and the error handling depends on the session's "Tracing"
''' value.
''' </summary>
Public Class ChangeProfile
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ChangeSettingsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SaveSettings As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents AssignmentCount As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignmentCountLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Read-only display of the agent's permissions, one entry per row in the form "PermissionType
    ''' - EAModule" after a leading blank entry.
    ''' </summary>
    Protected WithEvents AgentPermissions As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AgentPermissionsLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Read-only display of the group names returned for the agent, after a leading blank entry.
    ''' </summary>
    Protected WithEvents AgentGroupList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AgentGroupListLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NotificationMethod As System.Web.UI.WebControls.DropDownList
    Protected WithEvents NotificationMethodLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Filled with the placeholder text "NotChanged" on load; SaveSettings_Click does not send this
    ''' box to the update.
    ''' </summary>
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents PasswordLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Location As System.Web.UI.WebControls.TextBox
    Protected WithEvents LocationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Manager As System.Web.UI.WebControls.TextBox
    Protected WithEvents ManagerLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Phone As System.Web.UI.WebControls.TextBox
    Protected WithEvents PhoneLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AgentEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EmployeeNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmployeeNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AgentName As System.Web.UI.WebControls.TextBox
    Protected WithEvents AgentNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LoginID As System.Web.UI.WebControls.TextBox
    Protected WithEvents LoginIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PreferencePage As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents PanelImage As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Language As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Availability As System.Web.UI.WebControls.DropDownList
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Receives raw client-side VBScript that pops up a message box on the next render, rather than
    ''' plain text.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Builds the form in a fixed order: static lists, LastPage bookkeeping, translation, then the
    ''' database load, which runs only on the first request. On postbacks the controls keep their
    ''' values through view state, so user edits are not overwritten before SaveSettings_Click reads
    ''' them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' If errors occur and tracing is off there may be something wrong with the API.
        If Session("Tracing") = "False" Then
            ' With tracing off, any runtime error jumps to the label at the end and the page
            ' renders with whatever was filled so far; with tracing on, the error propagates.
            On Error GoTo ErrorHandler
        End If

        Dim SearchText, SearchTextPerms, LoginObject As Object

        ' Create a recordset
        Dim Results As New Recordset

        ' Each static list is filled only while empty, so postbacks do not append duplicates. The
        ' blank first Language entry is what SaveSettings_Click turns into "English".
        If Language.Items.Count < 1 Then
            Language.Items.Add(" ")
            Language.Items.Add("English")
            Language.Items.Add("Français")
            If Session("Spanish") = True Then
                Language.Items.Add("Español")
            End If
        End If

        If Availability.Items.Count < 1 Then
            Availability.Items.Add("Available")
            Availability.Items.Add("Absent")
        End If

        If NotificationMethod.Items.Count < 1 Then
            NotificationMethod.Items.Add("E-Mail")
            NotificationMethod.Items.Add("None")
        End If

        If Not IsPostBack Then
            ' LastPage is reset only on a first request arriving from a different page, using a
            ' case-insensitive path comparison. A reload from this page's own redirect or a
            ' postback keeps the original value. With no referrer the key is removed and GoBack
            ' does nothing.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                If Not Request.UrlReferrer Is Nothing Then
                    Session.Add("LastPage", Request.UrlReferrer.ToString)
                End If
            End If
        End If

        ' Captions are replaced only on the first request, and not at all for English.
        If Not Session("Language") = "English" And Not IsPostBack Then
            Translate()
        End If

        ' Single quotes are doubled so the login can sit inside the quoted literal of the WHERE
        ' clause built below, e.g. O'Neil becomes O''Neil.
        SearchText = Replace(Session("LoginID"), "'", "''")
        If Not IsNothing(SearchText) And Not IsPostBack Then
            Dim WhereClause As String = "AgentID = '" & SearchText & "'"
            ' Create a Login Object
            LoginObject = CreateObject("EasyAccess.biz")
            ' Get a list of matching records based on WhereClause
            Results = LoginObject.EAGet("Agents", "*", WhereClause, 200, "AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' No matching agent closes the recordset and leaves every box empty; the later list
            ' loads are skipped.
            If Not Results.EOF Then
                If Not IsDBNull(Results.Fields("Name").Value) Then AgentName.Text = Results.Fields("Name").Value
                If Not IsDBNull(Results.Fields("AgentID").Value) Then LoginID.Text = Results.Fields("AgentID").Value
                If Not IsDBNull(Results.Fields("EmployeeNumber").Value) Then EmployeeNumber.Text = Results.Fields("EmployeeNumber").Value
                If Not IsDBNull(Results.Fields("PhoneNumber").Value) Then Phone.Text = Results.Fields("PhoneNumber").Value
                If Not IsDBNull(Results.Fields("Manager").Value) Then Manager.Text = Results.Fields("Manager").Value
                If Not IsDBNull(Results.Fields("EmailAddress").Value) Then AgentEmail.Text = Results.Fields("EmailAddress").Value
                If Not IsDBNull(Results.Fields("Location").Value) Then Location.Text = Results.Fields("Location").Value
                ' Database NULLs leave the matching box empty instead of assigning DBNull.
                Password.Text = "NotChanged"
                ' Items added as plain strings have Value equal to Text, so FindByValue matches
                ' the stored text exactly, e.g. "Français" gives index 2. An unknown value makes
                ' FindByValue return Nothing, IndexOf return -1, and the selection is cleared.
                If Not IsDBNull(Results.Fields("Language").Value) Then Language.SelectedIndex = Language.Items.IndexOf(Language.Items.FindByValue(Results.Fields("Language").Value))
                If Not IsDBNull(Results.Fields("AgentStatus").Value) Then Availability.SelectedIndex = Availability.Items.IndexOf(Availability.Items.FindByValue(Results.Fields("AgentStatus").Value))
                If Not IsDBNull(Results.Fields("AssignedIncidents").Value) Then AssignmentCount.Text = Results.Fields("AssignedIncidents").Value
                Results.Close()
                ' Release the Login Object
                LoginObject = Nothing
                ' Uses the AgentID just read from the record, not the session login, for the group
                ' and permission queries.
                SearchTextPerms = Replace(LoginID.Text, "'", "''")
                ' Filled once with a blank first entry; on later requests view state keeps the
                ' items.
                If AgentGroupList.Items.Count < 1 Then
                    AgentGroupList.Items.Add(" ")
                    '       Create a Biz Object
                    LoginObject = CreateObject("EasyAccess.biz")
                    '       Get a recordset object using the getAgentGroupList method
                    Results = LoginObject.getAgentGroupList(SearchTextPerms, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    '       Check for incoming recordset
                    If Not Results.EOF Then
                        ' Move to the first record
                        Results.MoveFirst()
                        ' Loop until the End Of File
                        Do While Not Results.EOF
                            ' Group names are added in the order the recordset returns them.
                            AgentGroupList.Items.Add(Results.Fields("GroupName").Value)
                            ' Move to the next record
                            Results.MoveNext()
                        Loop
                    End If
                    ' Close the recordset object
                    Results.Close()
                    LoginObject = Nothing
                End If
                If AgentPermissions.Items.Count < 1 Then
                    AgentPermissions.Items.Add(" ")
                    '       Create a Biz Object
                    LoginObject = CreateObject("EasyAccess.biz")
                    '       Get a recordset object using the getAgentPermissionList method
                    Results = LoginObject.getAgentPermissionList(SearchTextPerms, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    '       Check for incoming recordset
                    If Not Results.EOF Then
                        ' Move to the first record
                        Results.MoveFirst()
                        ' Loop until the End Of File
                        Do While Not Results.EOF
                            ' Combines the two columns into one display string, e.g. "Read -
                            ' Incident".
                            AgentPermissions.Items.Add(Results.Fields("PermissionType").Value & " - " & Results.Fields("EAModule").Value)
                            ' Move to the next record
                            Results.MoveNext()
                        Loop
                    End If
                    ' Close the recordset object
                    Results.Close()
                    LoginObject = Nothing
                End If
            Else
                ' The recordset is closed before exiting so the COM object is released even when
                ' nothing matched.
                Results.Close()
                LoginObject = Nothing
                Exit Sub
            End If
        End If

' Reached both by error jumps and by normal fall-through, so reaching it does not imply failure.
ErrorHandler:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Each caption is read from application state under the key "&lt;language&gt; &lt;English
    ''' caption&gt;", e.g. "Français Login ID". A missing key yields Nothing, which leaves that
    ''' control's text empty.
    ''' </summary>
    Private Sub Translate()

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        LoginIDLabel.Text = Application.Item(Session("Language") & " Login ID")
        AgentNameLabel.Text = Application.Item(Session("Language") & " Agent Name")
        EmployeeNumberLabel.Text = Application.Item(Session("Language") & " Employee Number")
        EmailLabel.Text = Application.Item(Session("Language") & " Email")
        PhoneLabel.Text = Application.Item(Session("Language") & " Phone")
        ManagerLabel.Text = Application.Item(Session("Language") & " Manager")
        LocationLabel.Text = Application.Item(Session("Language") & " Location")
        PasswordLabel.Text = Application.Item(Session("Language") & " Password")
        AgentGroupListLabel.Text = Application.Item(Session("Language") & " Agent Group List")
        AgentPermissionsLabel.Text = Application.Item(Session("Language") & " Agent Permissions")
        Label2.Text = Application.Item(Session("Language") & " Availability")
        NotificationMethodLabel.Text = Application.Item(Session("Language") & " Notification Method")
        AssignmentCountLabel.Text = Application.Item(Session("Language") & " Assignment Count")
        Label3.Text = Application.Item(Session("Language") & " Preference Page")
        Label4.Text = Application.Item(Session("Language") & " Panel Image")
        Label5.Text = Application.Item(Session("Language") & " Language")
        SaveSettings.Text = Application.Item(Session("Language") & " Save Profile")

    End Sub

    ''' <summary>
    ''' The error handler only matters with tracing off; the redirect itself ends the request.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        ' If errors occur and tracing is off there may be something wrong with the API.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Same behavior as LinkButton1_Click: agents without Read rights on Incident get a client
    ''' message box and stay here. Otherwise the session flags make Priority1Redirect "True" and
    ''' OpenIncidentRedirect "False" before going to Search.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Dim MsgBoxCode As String
            ' Session "MsgBoxTitle" is inserted between double quotes as the message box title.
            MsgBoxCode = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & "You do not have permission to view the Incident Management module." & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            ErrorMessage.Text = MsgBoxCode
            Exit Sub
        Else
            ' Removing before adding replaces any value left by an earlier request.
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "True")
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
            Response.Redirect("Search.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Asks the business object whether AgentID holds PermissionType on EAModule. The result is set
    ''' through the function name, so an error with tracing off exits returning the Boolean default
    ''' False. Callers therefore treat a failed check as a denial.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        ' If errors occur and tracing is off there may be something wrong with the API.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' LDAP logins are checked under a fixed pseudo-ID instead of the caller's own ID, so every
        ' LDAP agent shares one rights set, and likewise every LDAP contact.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        ' Create a Biz Object
        Dim CheckPermsBiz = CreateObject("EasyAccess.biz")
        ' Check User Rights
        CheckPermissions = CheckPermsBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Release the Biz Object
        CheckPermsBiz = Nothing

ErrorHandler:

        Exit Function

    End Function

    ''' <summary>
    ''' Same check, flags and destination as LinkButton2_Click.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Dim MsgBoxCode As String
            MsgBoxCode = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & "You do not have permission to view the Incident Management module." & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            ErrorMessage.Text = MsgBoxCode
            Exit Sub
        Else
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "True")
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
            Response.Redirect("Search.aspx")
        End If

    End Sub

    ''' <summary>
    ''' After the same Read/Incident check, sets the StartNewIncident session flag to "True" and
    ''' opens Incident.aspx. On denial it shows the same client message box and stays on this page.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            Dim MsgBoxCode As String
            MsgBoxCode = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & "You do not have permission to view the Incident Management module." & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            ErrorMessage.Text = MsgBoxCode
            Exit Sub
        Else
            Session.Remove("StartNewIncident")
            Session.Add("StartNewIncident", "True")
            Response.Redirect("Incident.aspx")
        End If

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        Response.Redirect("ChangeSettings.aspx")

    End Sub

    ''' <summary>
    ''' Returns to the page remembered by Page_Load. With no stored page the click only posts back
    ''' and the form is redisplayed.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoBack.Click

        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If

    End Sub

    ''' <summary>
    ''' The session is abandoned before the redirect, so Login.aspx starts with a fresh session.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Logout.Click

        ' If errors occur and tracing is off there may be something wrong with the API.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Saves in three steps: fetch the numeric AgentIDint for the session login, build "Column =
    ''' 'value'" assignments, then pass them with the key and WHERE clause to EAUpdate. If the first
    ''' lookup finds nothing, it stops before any update.
    ''' </summary>
    Private Sub SaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSettings.Click

        ' If errors occur and tracing is off there may be something wrong with the API.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim Ident As String
        Dim ID As Long
        ' Params has 256 slots, but only indexes 0 to 8 are filled; the rest stay Nothing when the
        ' array is passed to EAUpdate.
        Dim Params(255), Ret As Object

        ' Create a recordset
        Dim Results As New Recordset

        Dim NoDebug As Object = 1

        Dim SearchText = Replace(Session("LoginID"), "'", "''")

        ' Create a Login Object
        Dim LoginObject = CreateObject("EasyAccess.biz")
        ' Get a list of matching records based on the AgentID
        Results = LoginObject.EAGet("Agents", "AgentIDint", "AgentID = '" & SearchText & "'", 1, "AgentIDint Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Results.EOF Then
            ' Get the first record
            Results.MoveFirst()
            ID = Results.Fields("AgentIDint").Value
            ' Release the recordset
            Results.Close()
            LoginObject = Nothing
        Else
            Results.Close()
            LoginObject = Nothing
            ' Written straight into the response, so the message box script appears ahead of the
            ' page markup instead of in ErrorMessage.
            Response.Write("<script language=" & Chr(34) & "vbscript" & Chr(34) & ">" & _
                       "MsgBox(" & Chr(34) & "Your AgentID could not be found in the Agents table." & Chr(34) & ")" & _
                       "</script>")
            ' If we cant find a record then what is the use
            Exit Sub
        End If

        ' Each value has its single quotes doubled so it fits inside its quoted literal, e.g. a
        ' location of St John's becomes Location = 'St John''s'.
        Ident = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
        Params(0) = "Name = '" & Replace(AgentName.Text, "'", "''") & "'"
        Params(1) = "EmployeeNumber = '" & Replace(EmployeeNumber.Text, "'", "''") & "'"
        Params(2) = "EMailAddress = '" & Replace(AgentEmail.Text, "'", "''") & "'"
        Params(3) = "PhoneNumber = '" & Replace(Phone.Text, "'", "''") & "'"
        Params(4) = "Manager = '" & Replace(Manager.Text, "'", "''") & "'"
        Params(5) = "Location = '" & Replace(Location.Text, "'", "''") & "'"
        ' A DropDownList with items always reports a selected item, so these two reads get the
        ' first entry when the user picked nothing.
        Params(6) = "AgentStatus = '" & Replace(Availability.SelectedItem.Text, "'", "''") & "'"
        Params(7) = "NotificationMethod = '" & Replace(NotificationMethod.SelectedItem.Text, "'", "''") & "'"

        ' Also updates the session language so the redirected page translates with the new choice.
        ' The blank entry is saved as 'English', and Params(8) stays Nothing only when no language
        ' item is selected.
        If IsNothing(Language.SelectedItem) = False Then
            If Trim(Language.SelectedItem.Text) <> "" Then
                Params(8) = "Language = '" & Replace(Language.SelectedItem.Text, "'", "''") & "'"
                Session.Remove("Language")
                Session.Add("Language", Language.SelectedItem.Text)
            Else
                Params(8) = "Language = 'English'"
                Session.Remove("Language")
                Session.Add("Language", "English")
            End If
        End If

        ' Create a Login Object
        LoginObject = CreateObject("EasyAccess.biz")
        ' Update the agent record using the EAUpdate method
        Ret = LoginObject.EAUpdate(ID, "Agents", Ident, SearchText, Params, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Release the Login Object
        LoginObject = Nothing

        ' Redirecting back to this page makes Page_Load run as a first request and reload the
        ' stored values.
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub

ErrorHandler:

        ' Response.Redirect ends the request with a ThreadAbortException, which lands here when
        ' tracing is off. The type test keeps a successful save from showing the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & "Your profile could not be saved." & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
        Exit Sub

    End Sub

    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        ' Redirects to whatever URL the session holds under "ConsolePage".
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

End Class
