Option Strict Off
Option Explicit On

Imports System.Web.UI.Page
Imports System.Web.UI.Control
Imports System.Web.UI.WebControls
Imports System.Web.HttpBrowserCapabilities
Imports System.Web
Imports System.Web.UI.HTMLControls
Imports ADODB
''' <summary>
''' Web form for submitting a new incident or change request without a named login. Page_Load checks
''' the browser and licence and fills the lookup lists. The tier dropdown handlers fill the category
''' cascade. SaveIncident_Click validates the input, saves the record and runs follow-up component
''' calls. It then stores an optional attachment. The session keeps the login identity, feature
''' flags and the draft field values shared across these methods.
''' </summary>
Public Class WebSubmit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Runs before Page_Load, so designer initialisation is finished before any control is read or
    ''' filled.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Runs on every request, postbacks included. Each lookup list below is filled only while it
    ''' has no items, so its items are not added again. RestoreDirtyData runs only on the first
    ''' request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'Check the Browser Compatibility
        Dim myBrowserCapabilities As HttpBrowserCapabilities = Context.Request.Browser
        ' Any browser whose reported name is not "IE" is sent to Browser.aspx. Every message this
        ' page shows is written as a client-side VBScript MsgBox block.
        If myBrowserCapabilities.Browser <> "IE" Then
            Response.Redirect("Browser.aspx")
            Exit Sub
        End If
        'Set the Application LCID
        If Not IsNothing(Session.Item("LCID")) Then
            ' A nonzero LCID stored earlier in the session sets the session culture. This changes
            ' how later date and number conversions, such as IsDate and CStr, are formatted and
            ' parsed. Zero leaves the server default in place.
            If Session("LCID") <> 0 Then Session.LCID = Session("LCID")
        End If
        'ToolTip Information For Users
        IncidentID.ToolTip = "Current Incident ID"
        ' The ToolTip strings below become the title attributes users see on hover. They have no
        ' effect on validation or saving.
        IncidentIDLabel.ToolTip = "Current IncidentID"
        PriorityLabel.ToolTip = "Please select a Priority"
        StatusLabel.ToolTip = "Please select a Status"
        StartDate.ToolTip = "Please enter the Start Date for the Incident"
        SLA.ToolTip = "Please select an SLA for the Incident"
        ProductLabel.ToolTip = "Please select the Tier 1"
        VersionLabel.ToolTip = "Please select the Tier 2"
        Platformlabel.ToolTip = "Please select the Tier 3"
        DatabaseLabel.ToolTip = "Please select the Tier 4"
        ResolutionDate.ToolTip = "Please enter the Resolution Date for the Incident"
        CauseType.ToolTip = "Please select the Cause Type for the Incident"
        Duration.ToolTip = "Duration is the difference between Start Date and Resolution Date according to Business Hours"
        ContactInformation.ToolTip = "Please enter information about the person requesting service"
        Summary.ToolTip = "Please enter the Summary of this Incident. Be brief and to the point, more information can be added in the Worklog."
        Resolution.ToolTip = "Please enter the Resolution of this Incident"
        AssignedToLabel.ToolTip = "Please select an Agent to assign to this Incident"
        AssignedToGroup.ToolTip = "Please select a Group to assign to this Incident"
        Submitter.ToolTip = "The person whom originally created the Incident"
        StartNewIncident.ToolTip = "Click here to start a new Incident"
        SaveIncident.ToolTip = "Click here to save the Incident"
        Assign.ToolTip = "Please select the Group to Assign to this Incident"
        ContactID.ToolTip = "Please select a Contact"
        FirstName.ToolTip = "Please enter the First Name of the Contact"
        CompanyLabel.ToolTip = "Please select the Company for the Contact"
        LastName.ToolTip = "Please enter the Last Name of the Contact"
        Address.ToolTip = "Please enter the Address of the Contact"
        Phone.ToolTip = "Please enter the Phone Number of the Contact"
        City.ToolTip = "Please enter the City of the Contact"
        EMail.ToolTip = "Please enter the E-Mail of the Contact"
        State.ToolTip = "Please enter the State or Province of the Contact"
        Zip.ToolTip = "Please enter the Zip Code or Postal Code of the Contact"
        SummaryLabel.ToolTip = "Please enter an Incident Summary"
        ContactInformation.ToolTip = "Please enter the information about the person requesting this Incident"
        ResolutionLabel1.ToolTip = "Information about what resolved the Incident"
        Assignmentlabel.ToolTip = "Information about whom is Assigned to the Incident"
        Categorizationlabel.ToolTip = "Information about how the Incident has been Categorized"
        IncidentDescriptionLabel.ToolTip = "Information describing this Incident"
        Priority.ToolTip = "Please select a Priority"
        AssetsDropDownListLabel.ToolTip = "List of Assets owned by this Contact"
        ' A visitor with no login gets the fixed identity LoginType "Contact" and LoginID
        ' "WebSubmitUser". Every later component call passes these two values plus the SessionID
        ' as its credentials. These lines must therefore run before the first CreateObject call.
        If IsNothing(Session.Item("LoginID")) Then
            Session.Add("LoginType", "Contact")
            Session.Add("LoginID", "WebSubmitUser")
        End If


        'Determine if Categorizations are Enabled in EasyAccess.biz

        Dim myRecordset As New Recordset
        Dim myData As Object
        myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
        ' getSettings returns one settings row for the current login. Only ForceCategorizations
        ' and AttachmentUNC are read from it.
        myRecordset = myData.getSettings(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' A DBNull value stores nothing, so the flag stays unset and the check at the end of
        ' Page_Load is false.
        If Not IsDBNull(myRecordset.Fields("ForceCategorizations").Value) Then Session.Add("ForceCategorizations", myRecordset.Fields("ForceCategorizations").Value)
        ' The anonymous submitter has no login settings: the attachment folder comes from the same row.
        If IsNothing(Session("AttachmentUNC")) And Not IsDBNull(myRecordset.Fields("AttachmentUNC").Value) Then Session("AttachmentUNC") = myRecordset.Fields("AttachmentUNC").Value
        ' The recordset is closed and the component reference released before the next component
        ' is created. Each lookup in this page follows the same create, read, close and release
        ' pattern.
        myRecordset.Close()
        myData = Nothing
        ' When categorisation is forced, the four tier labels are shown in bold as a visual cue.
        ' SaveIncident_Click enforces the rule by refusing to save without a Product tier.
        If Session("ForceCategorizations") = "Enabled" Then
            ProductLabel.Font.Bold = True
            VersionLabel.Font.Bold = True
            Platformlabel.Font.Bold = True
            DatabaseLabel.Font.Bold = True
        End If


        'This section ensures that the Tool is properly payed for as set in EasyAccess.biz
        Dim myData2 As Recordset = New Recordset
        myData = CreateObject("EasyAccess.biz")
        ' The EAGet arguments are: table, field list, WHERE clause, row limit (1 here), ORDER BY,
        ' then the credentials. The call reads the single configuration row with ConfigurationID
        ' 1.
        myData2 = myData.EAGet("EAConfiguration", "ReservedField1, Version", "ConfigurationID = 1", 1, "ConfigurationID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not myData2.EOF Then
            myData2.MoveFirst()
            If Not IsDBNull(myData2.Fields("Version").Value) Then
                ' Any Version text containing "SQL" records the session back end as "MSSQL". Any
                ' other non-null text records "Access". A null Version leaves the key unset.
                If InStr(myData2.Fields("Version").Value, "SQL") > 0 Then
                    Session.Add("Version", "MSSQL")
                Else
                    Session.Add("Version", "Access")
                End If
            End If
            If Not IsDBNull(myData2.Fields("ReservedField1").Value) Then
                ' The page stays open only when ReservedField1 is exactly "Enabled". A different
                ' value, a null or a missing configuration row all redirect to Login.aspx.
                If myData2.Fields("ReservedField1").Value <> "Enabled" Then
                    myData2.Close()
                    myData = Nothing
                    Response.Redirect("Login.aspx")
                End If
            Else
                myData2.Close()
                myData = Nothing
                Response.Redirect("Login.aspx")
            End If
        Else
            myData2.Close()
            myData = Nothing
            Response.Redirect("Login.aspx")
        End If
        myData2.Close()
        myData = Nothing

        'Determine what States have been listed in EasyAccess.biz
        If State.Items.Count < 1 Then
            State.Items.Add(" ")
            myData = CreateObject("EasyAccess.biz")
            myData2 = myData.getStates(Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                ' Each State item's text, which is also its value, is "ShortName - State".
                ' SaveIncident_Click stores this whole text, not just the short name.
                State.Items.Add(myData2.Fields("ShortName").Value & " - " & myData2.Fields("State").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If

        'Determine what Priorities have been listed in EasyAccess.biz
        If Priority.Items.Count < 1 Then
            Priority.Items.Add(" ")
            myData = CreateObject("EasyAccess.biz")
            myData2 = myData.getPriorityList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The ADO client-side Sort orders priorities by ID before the list is built. For
            ' example, PriorityID 2 with PriorityValue "High" gives the text "2 - High" and the
            ' value "2". Only the value is saved.
            myData2.Sort = "PriorityID Asc"
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                Priority.Items.Add(New ListItem(myData2.Fields("PriorityID").Value & " - " & myData2.Fields("PriorityValue").Value, myData2.Fields("PriorityID").Value))
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If

        'Get Products from EasyAccess.biz
        If Product.Items.Count < 1 Then
            ' Only the top tier (Product) is loaded here. Version, Platform and Database are
            ' filled later by the SelectedIndexChanged handlers as each tier above them is chosen.
            Product.Items.Add(" ")
            myData = CreateObject("EasyAccess.biz")
            myData2 = myData.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                Product.Items.Add(myData2.Fields("Product").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If

        ' On a first visit, draft values saved earlier in the session are written back into the
        ' form. Postbacks keep whatever the user has typed.
        If Not Page.IsPostBack Then
            'Restores Dirty Data if Navigating Back to Incident
            RestoreDirtyData()
        End If


        ' A non-empty IncidentID means a record was already saved from this form, so the save
        ' button stays disabled.
        If Not IncidentID.Text = "" Then
            SaveIncident.Enabled = False
        End If
' Errors caught by the handler end Page_Load here without any message to the user.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Validation runs in field order and stops at the first failure. Each failure writes a
    ''' VBScript alert into the response and exits before anything is saved.
    ''' </summary>
    Private Sub SaveIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'Save Incident
        Dim TextBoxValues(255) As Object
        Dim IncidentID As Object
        Dim RealIncidentID As Object
        Dim RS As New Recordset
        'Incident Value Checking
        If FirstName.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Contacts First Name."")</script>")
            Exit Sub
        End If
        If LastName.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Contacts Last Name."")</script>")
            Exit Sub
        End If
        If Phone.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Contacts Phone Number."")</script>")
            Exit Sub
        End If
        If EMail.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter the Contacts E-Mail."")</script>")
            Exit Sub
        End If
        If Summary.Text = "" Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please enter a Summary"")</script>")
            Exit Sub
        End If
        If Priority.SelectedItem.Text = " " Then
            Response.Write("<script language=""vbscript"">MsgBox(""Please select the Priority"")</script>")
            Exit Sub
        End If
        ' A Start Date is rejected only when it is non-blank and IsDate cannot parse it under the
        ' current session culture.
        If Not IsDate(StartDate.Text) And Not StartDate.Text = "" And Not IsNothing(StartDate.Text) Then
            Response.Write("<script language=""vbscript"">MsgBox(""The Start Date is not a proper Date format. Please select a date using the Calendar Control."")</script>")
            Exit Sub
        End If
        ' When categorisation is forced, a Product selection of only the blank sentinel, after
        ' trimming, blocks the save.
        If Session("ForceCategorizations") = "Enabled" Then
            If Trim(Product.SelectedItem.Text) = "" Then
                Response.Write("<script language=""vbscript"">MsgBox(""You must select a Categorization in order to save an Incident."")</script>")
                Exit Sub
            End If
        End If
        'Build the SQL
        If RequestType.SelectedItem.Text = "Incident Request" Then
            ' The contact is identified by "First Last" text. Every user value below goes through
            ' Replace, which doubles single quotes so the SQL literal stays closed. For example,
            ' O'Neil becomes 'O''Neil'.
            TextBoxValues(0) = "ContactID = '" & Replace(FirstName.Text, "'", "''") & " " & Replace(LastName.Text, "'", "''") & "'"
        Else
            TextBoxValues(0) = "ContactID = '" & Replace(FirstName.Text, "'", "''") & " " & Replace(LastName.Text, "'", "''") & "'"
        End If
        TextBoxValues(1) = "FirstName = '" & Replace(FirstName.Text, "'", "''") & "'"
        TextBoxValues(2) = "LastName = '" & Replace(LastName.Text, "'", "''") & "'"
        TextBoxValues(3) = "Address = '" & Replace(Address.Text, "'", "''") & "'"
        TextBoxValues(4) = "City = '" & Replace(City.Text, "'", "''") & "'"
        ' Stores the full selected State text. For a blank selection this is the single space from
        ' the sentinel item.
        TextBoxValues(5) = "State = '" & Replace(State.SelectedItem.Text, "'", "''") & "'"
        ' "Incident Request" writes to the Incident table's column names, such as Zip, SLAName and
        ' CompanyName. Any other request type writes the Change table's names, such as ZipCode,
        ' SLA and Company.
        If RequestType.SelectedItem.Text = "Incident Request" Then
            TextBoxValues(6) = "Zip = '" & Replace(Zip.Text, "'", "''") & "'"
        Else
            TextBoxValues(6) = "ZipCode = '" & Replace(Zip.Text, "'", "''") & "'"
        End If
        TextBoxValues(7) = "Priority = '" & Replace(Priority.SelectedItem.Value, "'", "''") & "'"
        ' Every submission from this page starts with the status "Open", whatever the Status
        ' control shows.
        TextBoxValues(8) = "Status = 'Open'"
        If RequestType.SelectedItem.Text = "Incident Request" Then
            ' With no SLA selected, the record is given the SLA name 'Default SLA'.
            If Not IsNothing(SLA.SelectedItem) Then TextBoxValues(9) = "SLAName = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'" Else TextBoxValues(9) = "SLAName = 'Default SLA'"
        Else
            If Not IsNothing(SLA.SelectedItem) Then TextBoxValues(9) = "SLA = '" & Replace(SLA.SelectedItem.Text, "'", "''") & "'" Else TextBoxValues(9) = "SLA = 'Default SLA'"
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            TextBoxValues(10) = "CompanyName = '" & Replace(CompanyName.Text, "'", "''") & "'"
        Else
            If Not Trim(CompanyName.Text) = "" Then
                TextBoxValues(10) = "Company = '" & Replace(CompanyName.Text, "'", "''") & "'"
            Else
                TextBoxValues(10) = "Company = ''"
            End If
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            ' Slot 11 is filled only when a Product item is selected. Choosing the blank sentinel
            ' stores an empty string instead of a space.
            If Not IsNothing(Product.SelectedItem) Then
                If Product.SelectedItem.Value <> " " Then
                    TextBoxValues(11) = "Product = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(11) = "Product = ''"
                End If
            End If
        Else
            If Not IsNothing(Product.SelectedItem) Then
                If Product.SelectedItem.Value <> " " Then
                    TextBoxValues(11) = "Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(11) = "Tier1 = ''"
                End If
            End If
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            If Not IsNothing(Version.SelectedItem) Then
                If Version.SelectedItem.Value <> " " Then
                    TextBoxValues(12) = "Version = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(12) = "Version = ''"
                End If
            End If
        Else
            If Not IsNothing(Version.SelectedItem) Then
                If Version.SelectedItem.Value <> " " Then
                    TextBoxValues(12) = "Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(12) = "Tier2 = ''"
                End If
            End If
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            If Not IsNothing(Platform.SelectedItem) Then
                If Platform.SelectedItem.Value <> " " Then
                    TextBoxValues(13) = "Platform = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(13) = "Platform = ''"
                End If
            End If
        Else
            If Not IsNothing(Platform.SelectedItem) Then
                If Platform.SelectedItem.Value <> " " Then
                    TextBoxValues(13) = "Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(13) = "Tier3 = ''"
                End If
            End If
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            If Not IsNothing(Database.SelectedItem) Then
                If Database.SelectedItem.Value <> " " Then
                    TextBoxValues(14) = "DB = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(14) = "DB = ''"
                End If
            End If
        Else
            If Not IsNothing(Database.SelectedItem) Then
                If Database.SelectedItem.Value <> " " Then
                    TextBoxValues(14) = "Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    TextBoxValues(14) = "Tier4 = ''"
                End If
            End If
        End If
        TextBoxValues(15) = "Summary = '" & Replace(Summary.Text, "'", "''") & "'"
        ' The timestamp comes from the business component's clock. GetServerTime falls back to the
        ' web server's Now only when its own error handler is active.
        Dim ServerTime As DateTime = GetServerTime()
        ' Builds year-month-day hour:minute:second with no zero padding. For example, 9:05:03
        ' becomes "9:5:3". The database must accept this unpadded form as a datetime literal.
        Dim strDateTime As String = CStr(Year(ServerTime)) & "-" & CStr(Month(ServerTime)) & "-" & CStr(Day(ServerTime)) & " " & CStr(Hour(ServerTime)) & ":" & CStr(Minute(ServerTime)) & ":" & CStr(Second(ServerTime))
        If RequestType.SelectedItem.Text = "Incident Request" Then
            TextBoxValues(16) = "StartDate = '" & strDateTime & "'"
        Else
            TextBoxValues(16) = "CreateDate = '" & strDateTime & "'"
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            TextBoxValues(17) = "ContactPhone = '" & Replace(Phone.Text, "'", "''") & "'"
        Else
            TextBoxValues(17) = "Phone = '" & Replace(Phone.Text, "'", "''") & "'"
        End If
        If RequestType.SelectedItem.Text = "Incident Request" Then
            TextBoxValues(18) = "ContactEMail = '" & Replace(EMail.Text, "'", "''") & "'"
        Else
            TextBoxValues(18) = "EMail = '" & Replace(EMail.Text, "'", "''") & "'"
        End If
        TextBoxValues(19) = "BusinessUnit = ''"
        TextBoxValues(20) = "Site = ''"
        TextBoxValues(21) = "Organization = ''"
        TextBoxValues(22) = "Department = ''"
        ' Records created here are always marked with the submitter 'WebSubmission', whatever
        ' login identity the session holds.
        TextBoxValues(24) = "Submitter = 'WebSubmission'"
        If Not IsNothing(AssignedToGroup.SelectedItem) Then TextBoxValues(25) = "AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Text, "'", "''") & "'"
        ' Incident records receive the same timestamp twice, as StartDate in slot 16 and
        ' CreateDate in slot 26. Change records get only CreateDate, in slot 16.
        If RequestType.SelectedItem.Text = "Incident Request" Then TextBoxValues(26) = "CreateDate = '" & strDateTime & "'"
        Submitter.Text = "Web Submission"
        Dim WHOCHANGEDIT As String = "Web Submission"
        Dim myData As Object
        Dim myLoginData As Object

        If RequestType.SelectedItem.Text = "Incident Request" Then
            'Save the Incident
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            ' EASave inserts the fragments into the named table and returns the new key value.
            ' Inside this method the local IncidentID variable hides the IncidentID text box, so
            ' the control is reached through Me.
            IncidentID = myData.EASave("Incident", "IncidentID", TextBoxValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myData = Nothing
            'Return the Incident ID to the user
            Me.IncidentID.Text = CStr(IncidentID)
            IncidentLabel.Text = "Incident " & CStr(IncidentID)

            'Auto Assign Incident to Agent
            RealIncidentID = Me.IncidentID.Text
            Dim Approver As String = Session("LoginID")
            Dim StrResult As String
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("BizClass.NET")
            ' Automatic assignment runs only when a group is selected. The group's display text is
            ' passed, not an ID.
            If Not IsNothing(AssignedToGroup.SelectedItem) Then StrResult = myLoginData.AssignToAgent("Incident", RealIncidentID, AssignedToGroup.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing

            'Get User Notifications
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("BizClass.NET")
            Dim Device As Boolean
            ' The follow-up calls use the session login as Approver. For anonymous visitors this
            ' is WebSubmitUser. Each call needs the saved ID, so they must follow EASave.
            Device = myLoginData.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            Device = myLoginData.CheckNotificationCriteria(RealIncidentID, Approver, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing

            'Check SLA's
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            ' checkSLA evaluates the SLA against the newly saved record. Its return value is kept
            ' only in the local variable.
            IncidentID = myLoginData.checkSLA(RealIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing
        Else
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            ' A change request is saved to the Change table keyed by ChangeID. It then goes
            ' through the same assign, notify and SLA steps as an incident.
            IncidentID = myData.EASave("Change", "ChangeID", TextBoxValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myData = Nothing
            'Return the Change ID to the user
            Me.IncidentID.Text = CStr(IncidentID)
            IncidentLabel.Text = "Change " & CStr(IncidentID)

            'Auto Assign Change to Agent
            RealIncidentID = Me.IncidentID.Text
            Dim Approver As String = Session("LoginID")
            Dim StrResult As String
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("BizClass.NET")
            If Not IsNothing(AssignedToGroup.SelectedItem) Then StrResult = myLoginData.AssignToAgent("Change", RealIncidentID, AssignedToGroup.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing

            'Get User Notifications
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("BizClass.NET")
            IncidentID = myLoginData.checkAssignmentCount(Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            Dim Device As Boolean
            Device = myLoginData.CheckNotificationCriteria(RealIncidentID, Approver, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing

            'Check SLA's
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            IncidentID = myLoginData.checkSLA(RealIncidentID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing

            'Check for Pre Defined Tasks
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            ' Only change requests get predefined tasks and approvals. Both calls run after
            ' checkSLA, on the saved change ID.
            IncidentID = myLoginData.checkPreDefinedTasks(RealIncidentID, "Change", Approver, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing

            'Check for Pre Defined Approvals
            myLoginData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            IncidentID = myLoginData.checkPreDefinedApprovals(RealIncidentID, "Change", Approver, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myLoginData = Nothing
        End If

        Dim myIncidentID As Object
        ' The ID is read back from the text box because the local IncidentID variable no longer
        ' holds it.
        myIncidentID = Me.IncidentID.Text

        'Save Attachment.
        If Trim(FileInput.PostedFile.FileName) <> "" Then
            'Don't Allow Duplicate Filenames
            Dim strFileName As String = FileInput.PostedFile.FileName
            ' Reduces the posted path to its bare file name. Forward slashes are turned into
            ' backslashes, then the text up to each backslash is dropped until none remain. For
            ' example, "C:\docs\a\report.txt" becomes "docs\a\report.txt", then "a\report.txt",
            ' then "report.txt". When InStr returns 0, Mid(...,1) leaves the text unchanged and
            ' the loop ends.
            Dim tmpString = Replace(strFileName, "/", "\")
            Dim intRes As Integer = 1
            While intRes <> 0
                intRes = InStr(tmpString, "\")
                tmpString = Mid(tmpString, intRes + 1)
            End While
            ' A file rejected by IsBlockedAttachment stops the method here. ClearDirtyData and the
            ' form reset below are skipped, and the saved record keeps no attachment.
            If IsBlockedAttachment(tmpString) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
            Dim path As String = Server.MapPath(".")
            If RequestType.SelectedItem.Text = "Incident Request" Then
                ' Attachments go to one folder per record under the session's AttachmentUNC. For
                ' example, incident 42 gives "<AttachmentUNC>\i42\report.txt" and change 42 gives
                ' "<AttachmentUNC>\Change42\report.txt".
                strFileName = Session("AttachmentUNC") & "\i" & myIncidentID & "\" & tmpString
            Else
                strFileName = Session("AttachmentUNC") & "\Change" & myIncidentID & "\" & tmpString
            End If
            ' A file of the same name already in that folder is never overwritten. The method
            ' stops with a message instead.
            If System.IO.File.Exists(strFileName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""A file by this name is already attached to the Change. Dlete the original before adding this new file of the same name."", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If RequestType.SelectedItem.Text = "Incident Request" Then
                ' The per-record folder is created on first use, before SaveAs writes into it.
                If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\i" & myIncidentID) Then System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\i" & myIncidentID)
            Else
                If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\Change" & myIncidentID) Then System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Change" & myIncidentID)
            End If
            FileInput.PostedFile.SaveAs(strFileName)

            ' The attachment row is built from: record type, record ID, full stored path, attach
            ' time and size in bytes from ContentLength.
            Dim AttachmentData(5) As Object
            If RequestType.SelectedItem.Text = "Incident Request" Then AttachmentData(0) = "Incident" Else AttachmentData(0) = "Change"
            AttachmentData(1) = myIncidentID
            AttachmentData(2) = strFileName
            ' The session ServerTime flag chooses the business component's clock. Otherwise the
            ' web server's local time is used.
            If Session("ServerTime") = "Enabled" Then
                AttachmentData(3) = GetServerTime()
            Else
                AttachmentData(3) = Now
            End If
            AttachmentData(4) = FileInput.PostedFile.ContentLength

            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            IncidentID = myData.saveAttachment(AttachmentData, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myData = Nothing
        End If

        'Clear Dirty Data
        ClearDirtyData()
        'This Prevents the user from being able to save the incident more than once.
        SaveIncident.Text = "Request Saved"
        SaveIncident.Enabled = False
        ' ClearIncident blanks the form and reloads the product list so the next request can be
        ' entered.
        ClearIncident()

        ' Success is reported through the ErrorMessage literal, which renders the VBScript alert
        ' on the returned page.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Thank you. Your Service Request has been submitted for processing. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        ' Prevents the success path from falling into the error handler below.
        Exit Sub
ErrorHandler:
        ' Err.Description is placed inside a VBScript string literal. Embedded double quotes are
        ' doubled and CR/LF are replaced by spaces so the literal stays valid on one line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub
    ''' <summary>
    ''' Runs when the top tier changes. The tiers below are emptied to their blank sentinel and
    ''' Version is reloaded. Any tier left with exactly one real choice is auto-selected and
    ''' cascades further. Finally the assignment groups are refreshed when that feature is on.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim myData As Object
        Dim myData2 As Recordset
        Dim myValues(4) As Object
        myData2 = New Recordset
        Dim strTempProduct As String = Replace(Product.SelectedItem.Value, "'", "''")

        'Reset the dependent dropdown list having depth of 1 or more.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Not IsNothing(Product.SelectedItem) Then
            Version.Items.Clear()
            Version.Items.Add(" ")
            Dim strTempVersion As String = ""
            myData = CreateObject("EasyAccess.biz")
            ' SQL AND binds tighter than OR. The filter therefore means: rows with this product
            ' and no company, or rows with this product whose company is a group the login belongs
            ' to. At most 9999 rows are returned, sorted by Version.
            myData2 = myData.EAGet("Categorizations", "Version", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '')  or ( Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "Version Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                If Not IsDBNull(myData2.Fields("Version").Value) Then
                    ' Rows are sorted, so duplicates are adjacent. Comparing each value with the
                    ' previous one skips repeats. For example, "1.0","1.0","2.0" gives the items "
                    ' ","1.0","2.0". Null versions are skipped without resetting the comparison.
                    If strTempVersion <> myData2.Fields("Version").Value Then
                        Version.Items.Add(myData2.Fields("Version").Value)
                    End If
                    strTempVersion = myData2.Fields("Version").Value
                End If
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If
        'Check the depth of the drop down list of dependent order. If the depth is 1, select by default and populate the next depth.
        If Version.Items.Count = 2 Then
            Version.SelectedIndex = 1
            myValues(0) = Product.SelectedItem.Value
            myValues(1) = Version.SelectedItem.Value
            If Product.SelectedItem.Value <> " " Then myValues(0) = Product.SelectedItem.Value
            If Version.SelectedItem.Value <> " " Then myValues(1) = Version.SelectedItem.Value
            myValues(2) = " "
            myValues(3) = " "
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            ' getPlatformList takes the tier values in array order: product, version, platform,
            ' database. The two lower tiers are passed as a single space here.
            myData2 = myData.getPlatformList("Incident", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty platform result ends the handler at this point, so the group refresh at the
            ' end is not reached.
            If myData2.EOF Then
                myData2.Close()
                myData = Nothing
                Exit Sub
            End If
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                Platform.Items.Add(myData2.Fields("Platform").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
            ' The same one-real-choice rule applies one level down. A single platform is selected
            ' and the Database tier is loaded.
            If Platform.Items.Count = 2 Then
                Platform.SelectedIndex = 1
                myValues(2) = Platform
                myValues(0) = Product.SelectedItem.Value
                myValues(1) = Version.SelectedItem.Value
                myValues(2) = Platform.SelectedItem.Value
                myValues(3) = ""
                myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
                myData2 = myData.getDatabaseList("Incident", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                If myData2.EOF Then
                    myData2.Close()
                    myData = Nothing
                    Exit Sub
                End If
                Database.Items.Clear()
                Database.Items.Add(" ")
                If Not myData2.EOF Then myData2.MoveFirst()
                Do While Not myData2.EOF
                    Database.Items.Add(myData2.Fields("DB").Value)
                    myData2.MoveNext()
                Loop
                myData2.Close()
                myData = Nothing
                If Database.Items.Count = 2 Then
                    Database.SelectedIndex = 1
                End If
            End If
        End If
        'Check the Depth of the Dropdown List of Independant Order. If customer wants to use Group to Assign functionality then this is the way to get the list of groups.
        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) AndAlso Not (Product.SelectedItem.Value = " ") Then
                myValues(0) = Product.SelectedItem.Value
            Else
                myValues(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Not (Version.SelectedItem.Value = " ") Then
                myValues(1) = Version.SelectedItem.Value
            Else
                myValues(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Not (Platform.SelectedItem.Value = " ") Then
                myValues(2) = Platform.SelectedItem.Value
            Else
                myValues(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Not (Database.SelectedItem.Value = " ") Then
                myValues(3) = Database.SelectedItem.Value
            Else
                myValues(3) = ""
            End If
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            ' The first RequestType entry is treated as an incident. Every other entry looks up
            ' change groups.
            If RequestType.SelectedIndex = 0 Then
                myData2 = myData.getAssignToGroup("Incident", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                myData2 = myData.getAssignToGroup("Change", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            Do While Not myData2.EOF
                AssignedToGroup.Items.Add(myData2.Fields("GroupName").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
            ' A single available group, besides the blank entry, is selected automatically.
            If AssignedToGroup.Items.Count = 2 Then
                AssignedToGroup.SelectedIndex = 1
            End If
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Runs when the Version tier changes. It reloads Platform from the categorisations matching
    ''' the chosen product and version, and empties Database. It then auto-selects single choices
    ''' and refreshes groups as the Product handler does.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim myData As Object
        Dim myData2 As Recordset
        Dim myValues(4) As Object
        myData2 = New Recordset
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) Then
            Dim strTempPlatform As String = ""
            myData = CreateObject("EasyAccess.biz")
            ' The same AND/OR grouping as the Product query. Matching rows have no company or
            ' belong to one of the login's groups, here filtered on both product and version.
            myData2 = myData.EAGet("Categorizations", "Platform", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                If Not IsDBNull(myData2.Fields("Platform").Value) Then
                    If strTempPlatform <> myData2.Fields("Platform").Value Then
                        Platform.Items.Add(myData2.Fields("Platform").Value)
                    End If
                    strTempPlatform = myData2.Fields("Platform").Value
                End If
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If
        'Check the depth of the drop down list of dependent order. If the depth is 1, select by default and populate the next depth.
        If Platform.Items.Count = 2 Then
            Platform.SelectedIndex = 1
            myValues(2) = Platform
            myValues(0) = Product.SelectedItem.Value
            myValues(1) = Version.SelectedItem.Value
            myValues(2) = Platform.SelectedItem.Value
            myValues(3) = ""
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            myData2 = myData.getDatabaseList("Incident", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If myData2.EOF Then
                myData2.Close()
                myData = Nothing
                Exit Sub
            End If
            Database.Items.Clear()
            Database.Items.Add(" ")
            If Not myData2.EOF Then myData2.MoveFirst()
            Do While Not myData2.EOF
                Database.Items.Add(myData2.Fields("DB").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
            If Database.Items.Count = 2 Then
                Database.SelectedIndex = 1
            End If
        End If
        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) AndAlso Not (Product.SelectedItem.Value = " ") Then
                myValues(0) = Product.SelectedItem.Value
            Else
                myValues(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Not (Version.SelectedItem.Value = " ") Then
                myValues(1) = Version.SelectedItem.Value
            Else
                myValues(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Not (Platform.SelectedItem.Value = " ") Then
                myValues(2) = Platform.SelectedItem.Value
            Else
                myValues(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Not (Database.SelectedItem.Value = " ") Then
                myValues(3) = Database.SelectedItem.Value
            Else
                myValues(3) = ""
            End If
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            If RequestType.SelectedIndex = 0 Then
                myData2 = myData.getAssignToGroup("Incident", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                myData2 = myData.getAssignToGroup("Change", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' With no matching groups, both assignment lists are cleared completely, without even
            ' a blank entry, and the handler ends.
            If myData2.EOF Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                myData2.Close()
                myData = Nothing
                Exit Sub
            End If
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            Do While Not myData2.EOF
                AssignedToGroup.Items.Add(myData2.Fields("GroupName").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Runs when Platform changes. It reloads Database for the chosen product, version and
    ''' platform, then refreshes the assignment groups. The tiers above are left untouched.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim myData As Object
        Dim myData2 As Recordset
        Dim myValues(4) As Object
        myData2 = New Recordset
        If Not IsNothing(Product.SelectedItem) And Not IsNothing(Version.SelectedItem) And Not IsNothing(Platform.SelectedItem) Then
            Dim strTempDatabase As String = ""
            myData = CreateObject("EasyAccess.biz")
            ' Besides the no-company and group-membership rows, this query also accepts rows whose
            ' company equals the trimmed CompanyName text typed on the form.
            myData2 = myData.EAGet("Categorizations", "DB", "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And (Company = '" & Trim(Replace(CompanyName.Text, "'", "''")) & "' or Company is NULL or Company = '') or (Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "' And Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "' And Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") & "')))", 9999, "DB Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not myData2.EOF Then myData2.MoveFirst()
            ' Database is cleared only when the query branch runs. If any upper tier has no
            ' selection, the current Database items are kept.
            Database.Items.Clear()
            Database.Items.Add(" ")
            Do While Not myData2.EOF
                If Not IsDBNull(myData2.Fields("DB").Value) Then
                    If strTempDatabase <> myData2.Fields("DB").Value Then
                        Database.Items.Add(myData2.Fields("DB").Value)
                    End If
                    strTempDatabase = myData2.Fields("DB").Value
                End If
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If
        'Check the depth of the drop down list of dependent order. If the depth is 1, select by default and populate the next depth.
        If Database.Items.Count = 2 Then
            Database.SelectedIndex = 1
        End If
        'IF CUSTOMER WANTS TO USE GROUP TO ASSIGN BY CLASSIFICATION TYPES THEN THIS CODE RUNS.THIS IS DEPENDING UPON THE CHOICE OF OUR CUSTOMERS. 
        If Session("GroupAssignments") = "Enabled" Then
            If Not IsNothing(Product.SelectedItem) AndAlso Not (Product.SelectedItem.Value = " ") Then
                myValues(0) = Product.SelectedItem.Value
            Else
                myValues(0) = ""
            End If
            If Not IsNothing(Version.SelectedItem) AndAlso Not (Version.SelectedItem.Value = " ") Then
                myValues(1) = Version.SelectedItem.Value
            Else
                myValues(1) = ""
            End If
            If Not IsNothing(Platform.SelectedItem) AndAlso Not (Platform.SelectedItem.Value = " ") Then
                myValues(2) = Platform.SelectedItem.Value
            Else
                myValues(2) = ""
            End If
            If Not IsNothing(Database.SelectedItem) AndAlso Not (Database.SelectedItem.Value = " ") Then
                myValues(3) = Database.SelectedItem.Value
            Else
                myValues(3) = ""
            End If
            myData = Microsoft.VisualBasic.Interaction.CreateObject("EasyAccess.biz")
            If RequestType.SelectedIndex = 0 Then
                myData2 = myData.getAssignToGroup("Incident", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Else
                myData2 = myData.getAssignToGroup("Change", myValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If
            ' An empty group result empties both assignment dropdowns and stops.
            If myData2.EOF Then
                AssignedToGroup.Items.Clear()
                AssignedTo.Items.Clear()
                myData2.Close()
                myData = Nothing
                Exit Sub
            End If
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")
            Do While Not myData2.EOF
                AssignedToGroup.Items.Add(myData2.Fields("GroupName").Value)
                myData2.MoveNext()
            Loop
            myData2.Close()
            myData = Nothing
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns the time reported by the business component. When the Tracing handler is active and
    ''' the call fails, the web server's local Now is returned instead. Without the handler the
    ''' error propagates to the caller.
    ''' </summary>
    Public Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim myBiz As Object
        myBiz = CreateObject("EasyAccess.biz")
        Dim ServerTime As DateTime
        ServerTime = myBiz.GetServerTime
        myBiz = Nothing
        Return ServerTime
ErrorHandler:
        Return Now
    End Function
    ''' <summary>
    ''' Disables every editable field and the save button, then records "True" under the session key
    ''' IncidentLocked. The key is removed first, so only the latest state is held.
    ''' </summary>
    Public Sub LockIncident()
        FirstName.Enabled = False
        LastName.Enabled = False
        Phone.Enabled = False
        EMail.Enabled = False
        City.Enabled = False
        StartDate.Enabled = False
        ContactID.Enabled = False
        ResolutionDate.Enabled = False
        CauseType.Enabled = False
        Duration.Enabled = False
        Resolution.Enabled = False
        Submitter.Enabled = False
        Summary.Enabled = False
        Priority.Enabled = False
        SLA.Enabled = False
        Priority.Enabled = False
        Version.Enabled = False
        AssignedToGroup.Enabled = False
        AssignedTo.Enabled = False
        Product.Enabled = False
        Version.Enabled = False
        Platform.Enabled = False
        Database.Enabled = False
        Address.Enabled = False
        State.Enabled = False
        Zip.Enabled = False
        Status.Enabled = False
        AssignedTo.Enabled = False
        AssignedToGroup.Enabled = False
        CauseType.Enabled = False
        Duration.Enabled = False
        Resolution.Enabled = False
        ResolutionDate.Enabled = False
        SaveIncident.Enabled = False
        'Add Session to Indicate that the Incident is Lockd.
        Session.Remove("IncidentLocked")
        ' Other pages can read this flag to know the form is read-only.
        Session.Add("IncidentLocked", "True")
    End Sub
    ''' <summary>
    ''' Reverses LockIncident on the same controls and records "False" under IncidentLocked.
    ''' </summary>
    Public Sub UnLockIncident()
        FirstName.Enabled = True
        LastName.Enabled = True
        Phone.Enabled = True
        EMail.Enabled = True
        City.Enabled = True
        StartDate.Enabled = True
        ContactID.Enabled = True
        ResolutionDate.Enabled = True
        CauseType.Enabled = True
        Duration.Enabled = True
        Resolution.Enabled = True
        Submitter.Enabled = True
        Summary.Enabled = True
        Priority.Enabled = True
        SLA.Enabled = True
        Priority.Enabled = True
        Version.Enabled = True
        AssignedToGroup.Enabled = True
        AssignedTo.Enabled = True
        Product.Enabled = True
        Version.Enabled = True
        Platform.Enabled = True
        Database.Enabled = True
        Address.Enabled = True
        State.Enabled = True
        Zip.Enabled = True
        Status.Enabled = True
        AssignedTo.Enabled = True
        AssignedToGroup.Enabled = True
        CauseType.Enabled = True
        Duration.Enabled = True
        Resolution.Enabled = True
        ResolutionDate.Enabled = True
        SaveIncident.Enabled = True
        Session.Remove("IncidentLocked")
        Session.Add("IncidentLocked", "False")
    End Sub
    ''' <summary>
    ''' Resets the form for a new request and reloads the product list. With the error handler
    ''' active, any failing step jumps to the end and leaves the later fields unchanged. The
    ''' function returns no value.
    ''' </summary>
    Public Function ClearIncident()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        FirstName.Text = ""
        LastName.Text = ""
        Address.Text = ""
        City.Text = ""
        Phone.Text = ""
        EMail.Text = ""
        CompanyName.Text = ""
        Zip.Text = ""
        ' The first State item is the blank sentinel. It is blanked and reselected rather than
        ' removed, so State keeps the list loaded by Page_Load.
        State.Items(0).Text = ""
        State.SelectedIndex = 0
        Summary.Text = ""
        Priority.Items(0).Text = " "
        Priority.SelectedIndex = 0
        ' The Product list is rebuilt from getProductList further down. This leaves one blank
        ' sentinel followed by the products.
        Product.Items.Add(" ")
        Product.Items(0).Text = " "
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()
        StartDate.Text = ""
        Resolution.Text = ""
        ResolutionDate.Text = ""
        Duration.Text = ""
        IncidentID.Text = ""
        IncidentLabel.Text = ""
        SaveIncident.Text = "Save Request"
        SaveIncident.Enabled = True

        Product.Items.Clear()
        Product.Items.Add(" ")
        Dim myData As Object = CreateObject("EasyAccess.biz")
        Dim myData2 As Recordset = myData.getProductList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not myData2.EOF Then myData2.MoveFirst()
        Do While Not myData2.EOF
            Product.Items.Add(myData2.Fields("Product").Value)
            myData2.MoveNext()
        Loop
        myData2.Close()
        myData = Nothing

        ' Each lower tier is left holding only its blank sentinel, ready for the cascade handlers
        ' to fill.
        Version.Items.Clear()
        Version.Items.Add(" ")
        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")
ErrorHandler:
    End Function
    ''' <summary>
    ''' Copies the current form values into session keys prefixed "Incident" so RestoreDirtyData can
    ''' refill the form later. On Error Resume Next skips any single failing copy. A TextBox's Text
    ''' is never Nothing, so each text check passes and a blank field stores an empty string.
    ''' </summary>
    Public Sub SaveDirtyData()
        On Error Resume Next
        ' Dropdowns save their selected display text, not the item value. A list with no selection
        ' saves nothing for that key.
        If Not IsNothing(ContactID.SelectedItem) Then
            Session.Remove("IncidentContactID")
            Session.Add("IncidentContactID", ContactID.SelectedItem.Text)
        End If
        If Not IsNothing(FirstName.Text) Then
            Session.Remove("IncidentFirstName")
            Session.Add("IncidentFirstName", FirstName.Text)
        End If
        If Not IsNothing(LastName.Text) Then
            Session.Remove("IncidentLastName")
            Session.Add("IncidentLastName", LastName.Text)
        End If
        If Not IsNothing(Phone.Text) Then
            Session.Remove("IncidentPhone")
            Session.Add("IncidentPhone", Phone.Text)
        End If
        If Not IsNothing(EMail.Text) Then
            Session.Remove("IncidentEMail")
            Session.Add("IncidentEMail", EMail.Text)
        End If
        If Not IsNothing(CompanyName.Text) Then
            Session.Remove("IncidentCompany")
            Session.Add("IncidentCompany", CompanyName.Text)
        End If
        If Not IsNothing(Address.Text) Then
            Session.Remove("IncidentAddress")
            Session.Add("IncidentAddress", Address.Text)
        End If
        If Not IsNothing(City.Text) Then
            Session.Remove("IncidentCity")
            Session.Add("IncidentCity", City.Text)
        End If
        If Not IsNothing(State.SelectedItem) Then
            Session.Remove("IncidentState")
            Session.Add("IncidentState", State.SelectedItem.Text)
        End If
        If Not IsNothing(Zip.Text) Then
            Session.Remove("IncidentZip")
            Session.Add("IncidentZip", Zip.Text)
        End If
        If Not IsNothing(Summary.Text) Then
            Session.Remove("IncidentSummary")
            Session.Add("IncidentSummary", Summary.Text)
        End If
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("IncidentPriority")
            Session.Add("IncidentPriority", Priority.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("IncidentStatus")
            Session.Add("IncidentStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(StartDate.Text) Then
            Session.Remove("IncidentStartdate")
            Session.Add("IncidentStartdate", StartDate.Text)
        End If
        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("IncidentSLA")
            Session.Add("IncidentSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("IncidentProduct")
            Session.Add("IncidentProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("IncidentVersion")
            Session.Add("IncidentVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("IncidentPlatform")
            Session.Add("IncidentPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("IncidentDatabase")
            Session.Add("IncidentDatabase", Database.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("IncidentAssignedToGroup")
            Session.Add("IncidentAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("IncidentAssignedTo")
            Session.Add("IncidentAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If Not IsNothing(ResolutionDate.Text) Then
            Session.Remove("IncidentResolutiondate")
            Session.Add("IncidentResolutiondate", ResolutionDate.Text)
        End If
        If Not IsNothing(CauseType.SelectedItem) Then
            Session.Remove("IncidentCauseType")
            Session.Add("IncidentCauseType", CauseType.SelectedItem.Text)
        End If
        If Not IsNothing(Resolution.Text) Then
            Session.Remove("IncidentResolution")
            Session.Add("IncidentResolution", Resolution.Text)
        End If
    End Sub
    ''' <summary>
    ''' Writes saved session values back into the form. Text boxes get the text directly. Each
    ''' dropdown has its first item selected and that item's text replaced with the saved text,
    ''' instead of searching for a matching item. On Error Resume Next skips fields whose list is
    ''' empty.
    ''' </summary>
    Public Sub RestoreDirtyData()
        On Error Resume Next
        If Not IsNothing(Session.Item("IncidentContactID")) Then
            ContactID.SelectedIndex = 0
            ContactID.SelectedItem.Text = Session("IncidentContactID")
        End If
        If Not IsNothing(Session.Item("IncidentFirstName")) Then
            FirstName.Text = Session("IncidentFirstName")
        End If
        If Not IsNothing(Session.Item("IncidentLastName")) Then
            LastName.Text = Session("IncidentLastName")
        End If
        If Not IsNothing(Session.Item("IncidentPhone")) Then
            Phone.Text = Session("IncidentPhone")
        End If
        If Not IsNothing(Session.Item("IncidentEMail")) Then
            EMail.Text = Session("IncidentEMail")
        End If
        If Not IsNothing(Session.Item("IncidentCompany")) Then
            CompanyName.Text = Session("IncidentCompany")
            CompanyName.Text = Session("IncidentCompany")
        End If
        If Not IsNothing(Session.Item("IncidentAddress")) Then
            Address.Text = Session("IncidentAddress")
        End If
        If Not IsNothing(Session.Item("IncidentCity")) Then
            City.Text = Session("IncidentCity")
        End If
        If Not IsNothing(Session.Item("IncidentState")) Then
            ' State has no index reset. The saved text replaces whichever item is currently
            ' selected, the blank first item on a fresh list.
            State.SelectedItem.Text = Session("IncidentState")
        End If
        If Not IsNothing(Session.Item("IncidentZip")) Then
            Zip.Text = Session("IncidentZip")
        End If
        If Not IsNothing(Session.Item("IncidentSummary")) Then
            Summary.Text = Session("IncidentSummary")
        End If
        If Not IsNothing(Session.Item("IncidentPriority")) Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("IncidentPriority")
        End If
        If Not IsNothing(Session.Item("IncidentStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("IncidentStatus")
        End If
        If Not IsNothing(Session.Item("IncidentStartdate")) Then
            StartDate.Text = Session("IncidentStartdate")
        End If
        If Not IsNothing(Session.Item("IncidentSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("IncidentSLA")
        End If
        If Not IsNothing(Session.Item("IncidentProduct")) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("IncidentProduct")
        End If
        If Not IsNothing(Session.Item("IncidentVersion")) Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("IncidentVersion")
        End If
        If Not IsNothing(Session.Item("IncidentPlatform")) Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("IncidentPlatform")
        End If
        If Not IsNothing(Session.Item("IncidentDatabase")) Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("IncidentDatabase")
        End If
        If Not IsNothing(Session.Item("IncidentAssignedToGroup")) Then
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session("IncidentAssignedToGroup")
        End If
        If Not IsNothing(Session.Item("IncidentAssignedTo")) Then
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("IncidentAssignedTo")
        End If
        If Not IsNothing(Session.Item("IncidentResolutionDate")) Then
            ResolutionDate.Text = Session("IncidentResolutionDate")
        End If
        If Not IsNothing(Session.Item("IncidentCauseType")) Then
            CauseType.SelectedIndex = 0
            CauseType.SelectedItem.Text = Session("IncidentCauseType")
        End If
        If Not IsNothing(Session.Item("IncidentResolution")) Then
            Resolution.Text = Session("IncidentResolution")
        End If
    End Sub
    ''' <summary>
    ''' Removes every draft key, including the worklog keys. Later first visits then show an empty
    ''' form. Removing a missing key does nothing.
    ''' </summary>
    Public Sub ClearDirtyData()
        On Error Resume Next
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentContactID")
        Session.Remove("IncidentFirstName")
        Session.Remove("IncidentLastName")
        Session.Remove("IncidentPhone")
        Session.Remove("IncidentEMail")
        Session.Remove("IncidentCompany")
        Session.Remove("IncidentAddress")
        Session.Remove("IncidentCity")
        Session.Remove("IncidentState")
        Session.Remove("IncidentZip")
        Session.Remove("IncidentSummary")
        Session.Remove("IncidentPriority")
        Session.Remove("IncidentStatus")
        Session.Remove("IncidentStartdate")
        Session.Remove("IncidentSLA")
        Session.Remove("IncidentProduct")
        Session.Remove("IncidentVersion")
        Session.Remove("IncidentPlatform")
        Session.Remove("IncidentDatabase")
        Session.Remove("IncidentAssignedToGroup")
        Session.Remove("IncidentAssignedTo")
        Session.Remove("IncidentResolutiondate")
        Session.Remove("IncidentCauseType")
        Session.Remove("IncidentResolution")
        Session.Remove("IncidentWorklogEntry")
        Session.Remove("IncidentWorklogDuration")
        Session.Remove("IncidentWorklogDate")
    End Sub

    ''' <summary>
    ''' Starts a fresh request by resetting the form. The draft values in the session are left as
    ''' they are.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        ClearIncident()
    End Sub
End Class
