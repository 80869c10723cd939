Imports System.Drawing
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for an administrators' licensing page. A grid lists every module licence together
''' with the single user-licence configuration row. Clicking a row's ID stores that row's key in the
''' session and reloads the page. The reload fills the edit boxes so a new licence key (and, for the
''' configuration row, a licence count) can be saved back.
''' </summary>
Public Class licensing
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents InstallTimeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents InstallTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents ComputerNameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ComputerName As System.Web.UI.WebControls.TextBox
    Protected WithEvents EAKeyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EAKey As System.Web.UI.WebControls.TextBox
    Protected WithEvents LicenseLabel As System.Web.UI.WebControls.Label
    Protected WithEvents License As System.Web.UI.WebControls.TextBox
    Protected WithEvents SaveLicense As System.Web.UI.WebControls.Button
    Protected WithEvents LicenseHelpLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents AgentLogin As System.Web.UI.WebControls.Button
    Protected WithEvents Email As System.Web.UI.WebControls.Button
    Protected WithEvents Settings As System.Web.UI.WebControls.Button
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents RecordLocking As System.Web.UI.WebControls.Button
    Protected WithEvents SystemMessages As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents EAModule As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents LicenseCount As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents AdministratorConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents dbid As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' While Session("Tracing") is "False", any run-time error jumps to the ErrorHandler label
        ' at the end, and the method returns quietly. With tracing on, errors surface as normal
        ' exceptions. The same pattern repeats in the other methods that check Tracing.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins never see this page; they are sent straight to the console page stored
        ' for their session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))
        ' A stored non-zero locale ID is applied to the session, which changes how dates and
        ' numbers such as InstallTime are formatted. A missing or zero value leaves the default
        ' locale.
        If Not IsNothing(Session("LCID")) Then If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        ErrorMessage.Text = ""
        LicenseHelpLabel.Text = "To obtain a permanent license, please contact Northwind Vendor Services at 555-0100 or 555-0101 or sales@vendor.example."

        ' With no LoggedIn entry, the session has expired or never logged in. The SessionTimeout
        ' flag tells the login page which case applies.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Non-administrators get a client-side message box script in the ErrorMessage literal.
        ' Leaving at this point skips the row load and the grid binding, so the grid stays empty
        ' for them.
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' StillLoggedIn checks the stored agent status, so a user marked "Logged Out" elsewhere is
        ' sent back to the login page even though the session still holds LoggedIn.
        If StillLoggedIn() = True Then
            'successful login
        Else
            Response.Redirect("Login.aspx")
        End If

        ' The edit boxes are filled only on a fresh request with a selected row. On postbacks the
        ' boxes keep what was typed, which SaveLicense_Click relies on for EAModule, License and
        ' LicenseCount.
        If Me.IsPostBack = False And Not IsNothing(Session("RecordLockLicenseID")) Then
            Dim objConfig As Object = CreateObject("BeldaLia.biz")
            Dim objRecordset As ADODB.Recordset
            ' Key 1 stands for the configuration row in EAConfiguration. Any other key is a
            ' LicenseID in the License table. The same split is used in SaveLicense_Click and in
            ' the C1 column of BindData.
            If Session("RecordLockLicenseID") = 1 Then
                objRecordset = objConfig.EAGet("EAConfiguration", "*", "ConfigurationID = " & Session("RecordLockLicenseID"), 1, "ConfigurationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                objRecordset = objConfig.EAGet("License", "*", "LicenseID = " & Session("RecordLockLicenseID"), 1, "LicenseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' An empty result means no stored row matches the selected key. The message is shown
            ' and the edit boxes stay blank.
            If objRecordset.EOF = True Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The .Biz Server has not been licensed. Please run the License utility on the server. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            objRecordset.MoveFirst()

            ' Each field is copied only when it is not DBNull, so a null column leaves the box at
            ' its current (empty) text rather than failing on the assignment.
            If Not IsDBNull(objRecordset.Fields("EAKey").Value) Then
                EAKey.Text = objRecordset.Fields("EAKey").Value
            End If
            If Not IsDBNull(objRecordset.Fields("License").Value) Then
                License.Text = objRecordset.Fields("License").Value
            End If
            If Not IsDBNull(objRecordset.Fields("InstallTime").Value) Then
                InstallTime.Text = objRecordset.Fields("InstallTime").Value
            End If

            ' The ComputerName box doubles as the module key box: it shows ComputerName for the
            ' configuration row and ModuleKey for a licence row. This matches the C3 alias used in
            ' BindData and SaveLicense_Click.
            If Session("RecordLockLicenseID") = 1 Then
                If Not IsDBNull(objRecordset.Fields("ComputerName").Value) Then
                    ComputerName.Text = objRecordset.Fields("ComputerName").Value
                End If
            Else
                If Not IsDBNull(objRecordset.Fields("ModuleKey").Value) Then
                    ComputerName.Text = objRecordset.Fields("ModuleKey").Value
                End If
            End If

            ' The configuration row has no EAModule column, so it gets the fixed label "User
            ' Licenses", the same text BindData puts in C2 for that row.
            If Session("RecordLockLicenseID") = 1 Then
                EAModule.Text = "User Licenses"
            Else
                If Not IsDBNull(objRecordset.Fields("EAModule").Value) Then
                    EAModule.Text = objRecordset.Fields("EAModule").Value
                End If
            End If

            ' Only the configuration row carries a LicenseCount column. Module licences are always
            ' shown with a count of 1, matching the '1' placed in C9 by BindData.
            If Session("RecordLockLicenseID") = 1 Then
                If Not IsDBNull(objRecordset.Fields("LicenseCount").Value) Then
                    LicenseCount.Text = objRecordset.Fields("LicenseCount").Value
                End If
            Else
                LicenseCount.Text = 1
            End If

            objRecordset.Close()
            objConfig = Nothing
        End If

        ' Restores the grid page kept by DataGrid1_Paged, so a reload after selecting or saving
        ' stays on the same page.
        If Not IsNothing(Session("LicensePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("LicensePageIndex")
        End If

        BindData()
        ' HighlightedLicenseID holds the clicked row's item index within its page, not the licence
        ' key. It is set by DataGrid1_Click and cleared by DataGrid1_Paged, because an index from
        ' another page would select the wrong row.
        If Not IsNothing(Session("HighlightedLicenseID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedLicenseID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
ErrorHandler:
    End Sub

    Private Sub SaveLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLicense.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        End If

        ' Install time, computer name (module key) and EAKey are the licence utility's values: they are
        ' read from the stored row, not taken from the form (Mono keeps what is posted into a ReadOnly box).
        Dim objStored As ADODB.Recordset
        ' The C3 alias gives ComputerName and ModuleKey the same field name, so the copy below
        ' needs no branch.
        If Session("RecordLockLicenseID") = 1 Then
            objStored = CreateObject("BeldaLia.biz").EAGet("EAConfiguration", "InstallTime, ComputerName as C3, EAKey", "ConfigurationID = 1", 1, "ConfigurationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ' Val followed by CLng turns the session value into a whole number before it goes into
            ' the criteria. For example, "7" becomes 7, and a missing value becomes 0.
            objStored = CreateObject("BeldaLia.biz").EAGet("License", "InstallTime, ModuleKey as C3, EAKey", "LicenseID = " & CLng(Val(Session("RecordLockLicenseID") & "")), 1, "LicenseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        ' The three boxes are cleared first, so if no stored row is found they stay empty and the
        ' checks below stop the save.
        InstallTime.Text = "" : ComputerName.Text = "" : EAKey.Text = ""
        If objStored.EOF = False Then
            ' Appending "" turns a DBNull field into an empty string, so a null column also fails
            ' the matching check below.
            InstallTime.Text = objStored.Fields("InstallTime").Value & ""
            ComputerName.Text = objStored.Fields("C3").Value & ""
            EAKey.Text = objStored.Fields("EAKey").Value & ""
        End If
        objStored.Close()

        ' The checks run in order and only the first failure is reported. The first three test
        ' stored values; EAModule and License test what was posted. License is not trimmed, so a
        ' key of spaces passes.
        If InstallTime.Text Is Nothing Or Trim(InstallTime.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Install Time is Missing. Please contact .Biz support. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf ComputerName.Text Is Nothing Or Trim(ComputerName.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Computer name is missing. Please contact .Biz support."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf EAKey.Text Is Nothing Or Trim(EAKey.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The EAKey is missing. Please contact .Biz support. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf EAModule.Text Is Nothing Or Trim(EAModule.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please specify the EAModule. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf License.Text Is Nothing Or License.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the License Key. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            Dim strLoginID, strCriteria As String
            Dim vResult, vFieldID As Object
            ' EAUpdate takes an array of "Field = value" fragments. Only the first one or two
            ' slots are filled here, and a License value has its single quotes doubled before it
            ' is wrapped in quotes.
            Dim vFieldValues(255) As Object
            If Session("RecordLockLicenseID") = 1 Then
                strCriteria = "ConfigurationID = " & Session("RecordLockLicenseID")
                vFieldID = Session("RecordLockLicenseID")
                strLoginID = Session("LoginID")
                vFieldValues(0) = "License = '" & Replace(License.Text, "'", "''") & "'"
                ' LicenseCount is written without quotes, so the box must hold plain numeric text
                ' for the update to be valid.
                vFieldValues(1) = "LicenseCount = " & LicenseCount.Text
                Dim objRecordset As Object = CreateObject("BeldaLia.biz")
                vResult = objRecordset.EAUpdate(vFieldID, "EAConfiguration", strCriteria, strLoginID, vFieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset = Nothing

            Else
                strCriteria = "LicenseID = " & Session("RecordLockLicenseID")
                vFieldID = Session("RecordLockLicenseID")
                strLoginID = Session("LoginID")
                vFieldValues(0) = "License = '" & Replace(License.Text, "'", "''") & "'"
                ' Saving any key other than "0" also clears LicenseExpiry to NULL. A key of "0"
                ' updates only the License column and leaves the expiry as it was.
                If Not License.Text = "0" Then
                    vFieldValues(1) = "LicenseExpiry = NULL"
                End If

                Dim objRecordset As Object = CreateObject("BeldaLia.biz")
                vResult = objRecordset.EAUpdate(vFieldID, "License", strCriteria, strLoginID, vFieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                objRecordset = Nothing

            End If

            ' The redirect starts a fresh request. RecordLockLicenseID is still in the session, so
            ' Page_Load reloads the just-saved row and rebinds the grid.
            Response.Redirect("Licensing.aspx")
        End If
ErrorHandler:
    End Sub

    Private Sub RecordLocking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordLocking.Click
        Response.Redirect("recordlocking.aspx")
    End Sub

    Private Sub Licensing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("licensing.aspx")
    End Sub

    Private Sub Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Settings.Click
        Response.Redirect("settings.aspx")
    End Sub

    Private Sub Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Email.Click
        Response.Redirect("email.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Abandoning the session removes LoggedIn and every other session value, so the next
        ' request to a protected page goes back to login.
        Session.Abandon()

        Response.Redirect("Login.aspx")
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns True only when the login ID has a status row that is not "Logged Out". The Agents
    ''' table is checked first and LDAPLogin only when Agents has no row. If an error is trapped,
    ''' the function keeps its default result, False.
    ''' </summary>
    Public Overloads Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim strLoginID As String
        ' Single quotes in the login ID are doubled because the ID is placed inside a quoted
        ' criteria string in both lookups.
        strLoginID = Replace(Session("LoginID"), "'", "''")
        Dim objConfig As Object = CreateObject("BeldaLia.biz")
        Dim objRecordset As ADODB.Recordset
        objRecordset = objConfig.EAGet("Agents", "Status", "AgentID ='" & strLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' No Agents row means a missing agent or a user who signed in through LDAP. The first
        ' recordset is closed and a new object queries LDAPLogin with the same escaped ID.
        If objRecordset.EOF = True Then
            StillLoggedIn = False
            objRecordset.Close()
            objConfig = Nothing
            objConfig = CreateObject("BeldaLia.biz")
            objRecordset = objConfig.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objRecordset.EOF = True Then
                StillLoggedIn = False
            Else
                ' Here a null Status counts as logged in. A row with Status NULL returns True,
                ' while in the Agents branch below the same null returns False.
                If Not IsDBNull(objRecordset.Fields("Status").Value) AndAlso objRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            objRecordset.MoveFirst()
            If IsDBNull(objRecordset.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If objRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        objRecordset.Close()
        objConfig = Nothing
ErrorHandler:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Replaces any previous OpenIncidentRedirect flag with "True" before moving to the search
    ''' page. LinkButton1_Click does the same with Priority1Redirect.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ' Remove followed by Add resets the StartNewIncident flag to "True" for the incident page
        ' to read.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub AgentLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentLogin.Click
        Response.Redirect("AgentLogins.aspx")
    End Sub

    Private Sub SystemMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemMessages.Click
        Response.Redirect("SystemMessages.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The console page address comes from the session, so each login type returns to its own
        ' console.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' The new page index is stored in the session so Page_Load can restore it on later
        ' requests. The highlight is dropped because its item index belonged to the previous page.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("LicensePageIndex")
        Session.Add("LicensePageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedLicenseID")
        BindData()
    End Sub

    ''' <summary>
    ''' Handles the grid's item commands. It reacts only to "LicenseID_Click", the command name
    ''' BindData gives the ID button column.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If e.CommandName = "LicenseID_Click" Then
            Dim strConvertedID As String
            ' DataKeys supplies the key of the clicked row, which becomes RecordLockLicenseID. A
            ' key of 1 makes Page_Load and SaveLicense_Click use the configuration row.
            strConvertedID = DataGrid1.DataKeys(e.Item.ItemIndex)
            Session.Remove("HighlightedLicenseID")
            Session.Add("HighlightedLicenseID", e.Item.ItemIndex)
            Session.Remove("RecordLockLicenseID")
            Session.Add("RecordLockLicenseID", strConvertedID)
            Session.Remove("LicensesPageIndex")
            Session.Add("LicensesPageIndex", DataGrid1.CurrentPageIndex)
            ' Redirecting instead of rebinding forces a non-postback request, which is the only
            ' case where Page_Load fills the edit boxes for the newly selected row.
            Response.Redirect("Licensing.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Builds the grid's columns and binds them to one combined result of licence rows and the
    ''' configuration row. It also updates the paging and count labels. Page_Load and
    ''' DataGrid1_Paged both call it.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx")
        Else
            Dim objRecordset As New ADODB.Recordset
            Dim objConfig As Object = CreateObject("BeldaLia.biz")
            Dim vNumRecords As Object

            ' The column text joins fields from the License table with a union over the
            ' configuration fields. The C1 to C9 aliases line both halves up for the grid. C9 is
            ' '1' for module licences and LicenseCount for the configuration row, and up to 99999
            ' rows are requested in C1 order.
            objRecordset = objConfig.EAGet("EAConfiguration", "LicenseID as C1, EAModule as C2, ModuleKey as C3, InstallTime as C4, EAKey as C5, LicenseDate as C6, LicenseExpiry as C7, License as C8, '1' as C9 from License union select ConfigurationID as C1, 'User Licenses' as C2, ComputerName as C3, InstallTime as C4, EAKey as C5, ' ' as C6, ' ' as C7, License as C8, LicenseCount as C9", "1=1", 99999, "C1 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The total is read before the copy into the DataSet. It is the full row count shown
            ' in NumFoundLabel, not just the rows on the current page.
            vNumRecords = objRecordset.RecordCount
            Dim objDataAdapter As New System.Data.OleDb.OleDbDataAdapter
            Dim objDataSet As New DataSet
            ' This OleDbDataAdapter.Fill overload copies the ADO recordset into a new DataTable
            ' named "Results", which becomes Tables(0) below.
            objDataAdapter.Fill(objDataSet, objRecordset, "Results")

            ' The columns are added in code on every bind. Clearing first stops duplicates when
            ' BindData runs twice in one request, as it does when Page_Load binds and
            ' DataGrid1_Paged then binds again.
            DataGrid1.Columns.Clear()

            ' The ID column is a button column, so clicking an ID raises the item command handled
            ' by DataGrid1_Click.
            Dim LicenseID As ButtonColumn
            LicenseID = New ButtonColumn
            LicenseID.HeaderText = "ID"
            LicenseID.DataTextField = "C1"         ' the datafield that contains the button text
            LicenseID.CommandName = "LicenseID_Click"     ' the command name displayed in the OnItemCommand event handler
            LicenseID.ItemStyle.ForeColor = Color.Blue         ' item style
            DataGrid1.Columns.Add(LicenseID)

            Dim eaEAModule As BoundColumn

            eaEAModule = New BoundColumn
            eaEAModule.HeaderText = "EAModule"
            eaEAModule.DataField = "C2"
            DataGrid1.Columns.Add(eaEAModule)

            Dim eaModuleKey As BoundColumn

            eaModuleKey = New BoundColumn
            eaModuleKey.HeaderText = "Module Key"
            eaModuleKey.DataField = "C3"
            DataGrid1.Columns.Add(eaModuleKey)


            Dim eaInstallTime As BoundColumn

            eaInstallTime = New BoundColumn
            eaInstallTime.HeaderText = "Install Time"
            eaInstallTime.DataField = "C4"
            DataGrid1.Columns.Add(eaInstallTime)

            Dim eaEAKey As BoundColumn

            eaEAKey = New BoundColumn
            eaEAKey.HeaderText = "EAKey"
            eaEAKey.DataField = "C5"
            DataGrid1.Columns.Add(eaEAKey)

            Dim eaLicenseDate As BoundColumn

            eaLicenseDate = New BoundColumn
            eaLicenseDate.HeaderText = "License Date"
            eaLicenseDate.DataField = "C6"
            DataGrid1.Columns.Add(eaLicenseDate)

            Dim eaLicenseExpiry As BoundColumn

            eaLicenseExpiry = New BoundColumn
            eaLicenseExpiry.HeaderText = "License Expiry"
            eaLicenseExpiry.DataField = "C7"
            DataGrid1.Columns.Add(eaLicenseExpiry)

            Dim eaLicense As BoundColumn

            eaLicense = New BoundColumn
            eaLicense.HeaderText = "License"
            eaLicense.DataField = "C8"
            DataGrid1.Columns.Add(eaLicense)

            Dim eaLicenseCount As BoundColumn

            eaLicenseCount = New BoundColumn
            eaLicenseCount.HeaderText = "License Count"
            eaLicenseCount.DataField = "C9"
            DataGrid1.Columns.Add(eaLicenseCount)

            DataGrid1.DataSource = objDataSet.Tables(0)
            DataGrid1.DataBind()

            ' With no rows, the grid and page label are hidden and the count text is blanked.
            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = ""
                NumFoundLabel.ForeColor = Color.White
            Else

                PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Color.White
                DataGrid1.Visible = True
                Dim intMin As Integer
                ' The first row number assumes 20 rows per page. For example, page index 2 gives
                ' (2 + 1) * 20 - 19 = 41, and with 5 items on that page intMax is 41 + 5 - 1 = 45.
                intMin = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                Dim intMax As Integer
                intMax = intMin + DataGrid1.Items.Count - 1

                NumFoundLabel.Text = "Displaying " & intMin & "-" & intMax & " of " & vNumRecords & " Licenses Found"
                NumFoundLabel.ForeColor = Color.White
            End If
            objDataAdapter.Dispose()
            objConfig = Nothing
        End If
ErrorHandler:
    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        Response.Redirect("AdministratorConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
