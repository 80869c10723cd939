' Loads the admin form for a pre-defined service request on every page request. It checks the
' session's login and admin rights, fills the lookup drop-downs once, and on the first request for
' a record held in session it takes or reports the record lock and copies the stored Incident,
' Change or Requisition values into the form. Every lookup and lock call goes through a late-bound
' COM business object created from its ProgID, passing login type, login ID and session ID, and
' the results come back as ADO recordsets that are read to EOF and then closed. Session keys carry
' the state between requests: the request type picks the branch, the record ID picks the record,
' and other keys hold an attribute ID, a lock ID for request-field editing, the grid page and a
' highlighted row. Each drop-down uses index 0 as the slot for the record's stored value, so the
' lookups must be loaded before the record values are copied in.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Web
Imports System.Net.Mail
Imports ADODB
Imports System.Web.SessionState
Imports System.Web.Mail
Imports System.Web.Security
Imports System.Web.UI.HtmlControls

Partial Public Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on first loads and postbacks alike. The guards and lookups run every time, while record
    ''' loading, lock handling, tooltips, translation and dirty-data restore are limited to the
    ''' first request by IsPostBack checks. It returns early, with the form only partly built, when
    ''' the user is not an admin or the record ID is -1.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Holds the open record's ID from session. It stays Nothing when no record is open, which
        ' disables Delete and skips every record-loading branch. Near the end it may be replaced
        ' by the TryAndGetLock ID.
        Dim CurrentIncidentID As Object
        Dim NewObject As Object
        ' RecordLock receives the Boolean results of getRecordLock and deleteRecordLock.
        ' CheckRecordLock receives checkRecordLock's result, which is compared both with this
        ' login's ID and with False.
        Dim RecordLock As Boolean
        Dim CheckRecordLock As String
        ' RS holds the open record or a main lookup, and LookupRS holds the dependent lookups.
        ' This keeps the record's recordset open while the lists that depend on it are read.
        Dim RS As Recordset
        Dim LookupRS As Recordset
        ' Criteria arrays for the platform and database lookups, resized with ReDim before each
        ' use.
        Dim PlatformArray() As Object
        Dim DatabaseArray() As Object

        ' The local error handler is installed only when the Tracing session value is exactly
        ' False. With any other value, including a missing one, errors leave Page_Load unhandled.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        ' Contact logins never see this page and are sent back to their console page.
        ' Response.Redirect ends the request, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' A session LCID of zero counts as unset and leaves the session culture alone. Any other
        ' value switches Session.LCID, which changes how dates and numbers are formatted.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Non-admins get a client-side VBScript MsgBox injected through the ErrorMessage label,
        ' and the method returns before any lookup or record is loaded. A missing IsAdmin value
        ' compares equal to False, so it is refused too.
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Only admins reach this point. The label is cleared so a message set on an earlier
        ' request does not show again.
        ErrorMessage.Text = ""

        ' A missing LoggedIn value means the session expired, and the login page is told so
        ' through its query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' StillLoggedIn is asked only for non-contact logins. A False result sends the user to the
        ' login page without the timeout flag.
        If Session("LoginType") <> "Contact" And Session("LoginType") <> "LDAP-Contact" Then
            If StillLoggedIn() = False Then
                Response.Redirect("Login.aspx")
            End If
        End If

        ' Each lookup list is filled only while it is empty, because items kept across postbacks
        ' would otherwise be appended twice. The blank first item is the slot that is later
        ' overwritten with the open record's stored value.
        If Status.Items.Count < 1 Then

            Status.Items.Add(" ")

            ' Each lookup creates its own late-bound instance of the business object. Its methods
            ' are resolved at run time, so a wrong method name fails only when that line is
            ' reached.
            NewObject = CreateObject("EasyAccess.biz")

            ' The request type picks which module's statuses are offered. When no type is in
            ' session, the Incident list is used.
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Or IsNothing(Session("RecordLockPreDefinedServiceRequestType")) Then
                LookupRS = NewObject.getStatusList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
                LookupRS = NewObject.getStatusList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
                LookupRS = NewObject.getStatusList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End If

            ' MoveFirst is called only on a non-empty recordset, because moving on an empty ADO
            ' recordset raises an error. The loop then reads rows until EOF, and the lookups below
            ' follow the same pattern.
            If LookupRS.EOF <> True Then
                LookupRS.MoveFirst()
            End If

            Do Until LookupRS.EOF

                ' Null statuses are skipped, so no empty entry appears apart from the leading
                ' blank.
                If IsDBNull(LookupRS.Fields("Status").Value) <> True Then
                    Status.Items.Add(LookupRS.Fields("Status").Value)
                End If

                LookupRS.MoveNext()

            Loop

            ' Closing the recordset and dropping the reference releases this lookup's COM objects.
            ' The same create, read, close and release sequence repeats for each list below.
            LookupRS.Close()

            NewObject = Nothing

        End If

        If Priority.Items.Count < 1 Then

            Priority.Items.Add(" ")

            NewObject = CreateObject("EasyAccess.biz")

            ' Priorities always come from the Incident module, whatever the request type.
            RS = NewObject.getPriorityList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' ADO sorts the returned rows by PriorityID before they are read, so the list appears
            ' in ID order.
            RS.Sort = "PriorityID Asc"

            If RS.EOF <> True Then
                RS.MoveFirst()
            End If

            Do Until RS.EOF

                ' Each entry shows the ID and its label but posts back only the ID. A row with
                ' PriorityID 2 and PriorityValue Urgent becomes the text "2 - Urgent" with the
                ' value "2".
                Priority.Items.Add(New ListItem(RS.Fields("PriorityID").Value & " - " & RS.Fields("PriorityValue").Value, RS.Fields("PriorityID").Value))

                RS.MoveNext()

            Loop

            RS.Close()

            NewObject = Nothing

        End If

        If SLA.Items.Count < 1 Then

            SLA.Items.Add(" ")

            NewObject = CreateObject("EasyAccess.biz")

            ' SLA names also come from the Incident module for every request type. Unlike statuses
            ' and groups, null names are not filtered out here.
            RS = NewObject.getSLAShortList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RS.EOF <> True Then
                RS.MoveFirst()
            End If

            Do Until RS.EOF

                SLA.Items.Add(RS.Fields("SLAName").Value)

                RS.MoveNext()

            Loop

            RS.Close()

            NewObject = Nothing

        End If

        ' This list counts as loaded only when it holds more than the blank entry. A list holding
        ' only the blank is cleared and rebuilt instead of getting a second blank.
        If AssignedToGroup.Items.Count < 2 Then

            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(" ")

            NewObject = CreateObject("EasyAccess.biz")

            RS = NewObject.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RS.EOF <> True Then
                RS.MoveFirst()
            End If

            Do Until RS.EOF

                If IsDBNull(RS.Fields("GroupName").Value) <> True Then
                    AssignedToGroup.Items.Add(RS.Fields("GroupName").Value)
                End If

                RS.MoveNext()

            Loop

            RS.Close()

            NewObject = Nothing

        End If

        ' Agent IDs fill the assignee list. Here the read loop sits inside the EOF check, so an
        ' empty result leaves only the blank entry.
        If AssignedTo.Items.Count < 1 Then

            AssignedTo.Items.Clear()
            AssignedTo.Items.Add(" ")

            NewObject = CreateObject("EasyAccess.biz")

            RS = NewObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)

            If RS.EOF <> True Then
                RS.MoveFirst()

                Do Until RS.EOF

                    If IsDBNull(RS.Fields("AgentID").Value) <> True Then
                        AssignedTo.Items.Add(RS.Fields("AgentID").Value)
                    End If

                    RS.MoveNext()

                Loop

            End If

            RS.Close()

            NewObject = Nothing

        End If

        ' On the first load with Incident selected, the product list is rebuilt from the Incident
        ' module, starting with an empty-string entry. For the other request types, products are
        ' added only inside the record-loading branches below.
        If RequestType.SelectedValue = "Incident" And Page.IsPostBack = False Then

            Product.Items.Clear()
            Product.Items.Add("")

            NewObject = CreateObject("EasyAccess.biz")

            LookupRS = NewObject.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If LookupRS.EOF <> True Then
                LookupRS.MoveFirst()
            End If

            Do Until LookupRS.EOF

                Product.Items.Add(LookupRS.Fields("Product").Value)

                LookupRS.MoveNext()

            Loop

            LookupRS.Close()

            NewObject = Nothing

        End If

        ' Tooltips, and for any language other than English the translated text, are set on the
        ' first request only.
        If Page.IsPostBack = False Then
            LoadToolTip()
        End If

        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If


        ' Once a record is open, the request type can no longer be changed, since each branch
        ' below reads from a different table and lock module.
        If IsNothing(Session("RecordLockPreDefinedServiceRequestID")) = False Then

            CurrentIncidentID = Session("RecordLockPreDefinedServiceRequestID")

            RequestType.Enabled = False

        End If

        ' With no record open there is nothing to delete.
        If CurrentIncidentID Is Nothing Then
            DeleteIncident.Enabled = False
        End If

        ' An ID of -1 gets the license-expired message and the page stops loading. The message
        ' text is read from Application state under the language name followed by the English
        ' sentence, so for French the key is "French Your current Server License has expired. ..."
        ' and each language needs its own entry.
        If CurrentIncidentID = -1 Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        ' Incident branch. On the first load the request-type selector is set to its first entry.
        ' The record is loaded and locked only on the first request, so postbacks keep the values
        ' the user has edited.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

            If Page.IsPostBack = False Then
                RequestType.SelectedIndex = 0
            End If

            If CurrentIncidentID Is Nothing = False And Page.IsPostBack = False Then

                Dim LoginID As String = Session("LoginID")

                ' CurrentIncidentID was read from this same key, so on this path the check passes.
                ' Any lock this login already holds on the record is then cleared before the fresh
                ' lock check.
                If IsNothing(Session("RecordLockPreDefinedServiceRequestID")) = False Then

                    NewObject = CreateObject("EasyAccess.biz")

                    ' Only this login's own lock on this record is released here. The Change and
                    ' Requisition branches do the same with their own module name.
                    CheckRecordLock = NewObject.checkRecordLock(CurrentIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If CheckRecordLock = Session("LoginID") Then
                        RecordLock = NewObject.deleteRecordLock(CurrentIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End If

                    NewObject = Nothing

                End If

                NewObject = CreateObject("EasyAccess.biz")

                ' checkRecordLock reports who holds the lock. Its result is compared with both
                ' False and this login's ID, so a result that matches neither means another login
                ' holds the record.
                CheckRecordLock = NewObject.checkRecordLock(CurrentIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

                NewObject = Nothing

                If CheckRecordLock <> False And CheckRecordLock <> Session("LoginID") Then

                    ' The locked-record message uses the same language-prefixed Application key
                    ' scheme as the license message.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Incident is currently locked. You will not be able to make changes to this Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    ' Session.Add overwrites the existing key, so the record ID stays in session
                    ' whether or not the lock was won. LockIncident is then called for the locked
                    ' case.
                    Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                    Call LockIncident()

                Else

                    ' A lock this login still holds is removed first, so getRecordLock starts from
                    ' an unlocked record.
                    If CheckRecordLock = Session("LoginID") Then
                        NewObject = CreateObject("EasyAccess.biz")
                        RecordLock = NewObject.deleteRecordLock(CurrentIncidentID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        NewObject = Nothing
                    End If

                    NewObject = CreateObject("EasyAccess.biz")

                    ' getRecordLock claims the record for this login. A False result is handled
                    ' exactly like a lock held by another login.
                    RecordLock = NewObject.getRecordLock(CurrentIncidentID, LoginID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    NewObject = Nothing

                    If RecordLock = False Then

                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Incident is currently locked. You will not be able to make changes to this Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                        Call LockIncident()

                    Else

                        Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                    End If

                End If

                NewObject = CreateObject("EasyAccess.biz")

                ' The record is loaded after the lock step whatever its outcome, so a locked
                ' record is still displayed.
                RS = NewObject.getIncident(CurrentIncidentID, Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' The session's ID is shown first and is replaced by the stored IncidentID when
                ' that field is not null.
                IncidentID.Text = CurrentIncidentID

                ' The label shows the ID with its sign flipped: an ID of -42 gives "Request 42",
                ' and 42 gives "Request -42".
                IncidentLabel.Text = "Request " & CurrentIncidentID * -1

                If IsDBNull(RS.Fields("IncidentID").Value) <> True Then IncidentID.Text = RS.Fields("IncidentID").Value

                If IsDBNull(RS.Fields("ResolutionSummary").Value) <> True Then Resolution.Text = RS.Fields("ResolutionSummary").Value

                If IsDBNull(RS.Fields("StatusReason").Value) <> True Then StatusReason.Text = RS.Fields("StatusReason").Value

                If IsDBNull(RS.Fields("Submitter").Value) <> True Then Submitter.Text = RS.Fields("Submitter").Value

                If IsDBNull(RS.Fields("Summary").Value) <> True Then Summary.Text = RS.Fields("Summary").Value

                If IsDBNull(RS.Fields("ResolutionSummary").Value) <> True Then Resolution.Text = RS.Fields("ResolutionSummary").Value

                ' Stored values go into the text of each list's first item, the blank placeholder
                ' added above, so the record's value is what the list shows first. Those
                ' placeholders were added by text alone, so their value follows the new text.
                If IsDBNull(RS.Fields("Priority").Value) <> True Then Priority.Items(0).Text = RS.Fields("Priority").Value

                If IsDBNull(RS.Fields("Status").Value) <> True Then Status.Items(0).Text = RS.Fields("Status").Value

                If IsDBNull(RS.Fields("SLAName").Value) <> True Then SLA.Items(0).Text = RS.Fields("SLAName").Value

                If IsDBNull(RS.Fields("AssignedToGroup").Value) <> True Then AssignedToGroup.Items(0).Text = RS.Fields("AssignedToGroup").Value

                If IsDBNull(RS.Fields("AssignedTo").Value) <> True Then AssignedTo.Items(0).Text = RS.Fields("AssignedTo").Value

                ' A drop-down with no explicit selection returns its first item, so this tests the
                ' stored group just copied into item 0. A non-blank group narrows the assignee
                ' list to that group's members.
                If Trim(AssignedToGroup.SelectedItem.Value) <> "" Then

                    If IsDBNull(RS.Fields("AssignedTo").Value) <> True Then
                        AssignedTo.Items(0).Text = RS.Fields("AssignedTo").Value
                    Else
                        AssignedTo.Items(0).Text = " "
                    End If

                    NewObject = CreateObject("EasyAccess.biz")

                    ' EAGet receives the table list, column list, filter and sort order. The
                    ' filter joins group members to groups and agents and keeps only agents whose
                    ' status is Available. Single quotes in the group name are doubled so that a
                    ' name like Night'Shift stays one SQL literal, Night''Shift.
                    LookupRS = NewObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    ' The current assignee is saved before the list is cleared so it can stay at
                    ' index 0. Members equal to it are skipped so it is not listed twice. For
                    ' assignee agent1 with available members agent1 and agent2, the list becomes
                    ' agent1, agent2 and then a blank.
                    Dim AssignedToAgent As String = AssignedTo.Items(0).Text

                    AssignedTo.Items.Clear()
                    AssignedTo.Items.Add(AssignedToAgent)

                    Do Until LookupRS.EOF
                        If LookupRS.Fields("AgentID").Value <> AssignedToAgent Then
                            AssignedTo.Items.Add(LookupRS.Fields("AgentID").Value)
                        End If
                        LookupRS.MoveNext()
                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                    ' The trailing blank entry lets the user choose no assignee.
                    AssignedTo.Items.Add(" ")

                    AssignedTo.Items(0).Text = AssignedToAgent

                End If

                ' A stored product rebuilds the product list with that product first, an empty
                ' entry second and then the full Incident product list. Item 0's value is then set
                ' explicitly to the stored product.
                If IsDBNull(RS.Fields("Product").Value) <> True Then

                    Product.Items.Clear()
                    Product.Items.Add(RS.Fields("Product").Value)
                    Product.Items.Add("")

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Product.Items.Add(LookupRS.Fields("Product").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                    Product.Items(0).Value = RS.Fields("Product").Value

                Else

                    ' Without a stored product, an empty entry is appended to whatever product
                    ' list already exists.
                    Product.Items.Add("")

                End If

                ' The version list is built only when the record has a version and the product
                ' shown is non-blank, because versions are looked up per product. The product name
                ' has its quotes doubled before it is passed on.
                If IsDBNull(RS.Fields("Version").Value) = False And Trim(Product.SelectedItem.Text) <> "" Then

                    Dim ProductName As String

                    ProductName = Product.SelectedItem.Text

                    Version.Items.Clear()
                    Version.Items.Add(RS.Fields("Version").Value)
                    Version.Items.Add(" ")

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getVersionList("Incident", Replace(ProductName, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Version.Items.Add(LookupRS.Fields("Version").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    ' Otherwise a single blank is appended, so the version list has an item for
                    ' Version.SelectedItem to return in the checks below.
                    Version.Items.Add(" ")

                End If

                ' Platforms depend on both product and version, so this step needs both to be
                ' non-blank as well as a stored platform.
                If IsDBNull(RS.Fields("Platform").Value) = False And Trim(Product.SelectedItem.Text) <> "" And Trim(Version.SelectedItem.Text) <> "" Then

                    Platform.Items.Clear()
                    Platform.Items.Add(RS.Fields("Platform").Value)
                    Platform.Items.Add("")

                    ' ReDim with 4 gives five slots, 0 to 4. Slot 0 holds the product, slot 1 the
                    ' version, slots 2 and 3 a single space each, and slot 4 stays empty. Slot 1
                    ' is filled only when the version text is not exactly one space.
                    ReDim PlatformArray(4)

                    If Trim(Product.SelectedItem.Text) <> "" Then
                        PlatformArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                    End If

                    If Version.SelectedItem.Text <> " " Then
                        PlatformArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                    End If

                    PlatformArray(2) = " "
                    PlatformArray(3) = " "

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getPlatformList("Incident", PlatformArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Platform.Items.Add(LookupRS.Fields("Platform").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Platform.Items.Add(" ")

                End If

                ' The database step needs product, version and platform all non-blank. Its
                ' criteria array carries those three values with quotes doubled and an empty
                ' string in slot 3.
                If IsDBNull(RS.Fields("DB").Value) = False And Trim(Product.SelectedItem.Text) <> "" And Trim(Version.SelectedItem.Text) <> "" And Trim(Platform.SelectedItem.Text) <> "" Then

                    Database.Items.Clear()
                    Database.Items.Add(RS.Fields("DB").Value)
                    Database.Items.Add(" ")

                    ReDim DatabaseArray(4)

                    DatabaseArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                    DatabaseArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                    DatabaseArray(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                    DatabaseArray(3) = ""

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getDatabaseList("Incident", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Database.Items.Add(LookupRS.Fields("DB").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Database.Items.Add(" ")

                End If

                ' After the record is copied in, the main recordset is closed and the save
                ' button's caption shows that an existing request is being edited.
                RS.Close()

                NewObject = Nothing

                SaveIncident.Text = "Modify Request"

            End If

        End If

        ' Change branch. The flow matches the Incident branch, but locks use the Change module,
        ' the record is read from the Change table by ChangeID, and the fields map differently:
        ' CompletionType fills Resolution, SLA fills the SLA list, and Tier1 to Tier4 fill
        ' Product, Version, Platform and Database.
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then

            If Page.IsPostBack = False Then
                RequestType.SelectedIndex = 1
            End If

            If CurrentIncidentID Is Nothing = False And Page.IsPostBack = False Then

                Dim LoginID As String = Session("LoginID")

                If IsNothing(Session("RecordLockPreDefinedServiceRequestID")) = False Then

                    NewObject = CreateObject("EasyAccess.biz")

                    CheckRecordLock = NewObject.checkRecordLock(CurrentIncidentID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If CheckRecordLock = Session("LoginID") Then
                        RecordLock = NewObject.deleteRecordLock(CurrentIncidentID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End If

                    NewObject = Nothing

                End If

                NewObject = CreateObject("EasyAccess.biz")

                CheckRecordLock = NewObject.checkRecordLock(CurrentIncidentID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

                NewObject = Nothing

                If CheckRecordLock <> False And CheckRecordLock <> Session("LoginID") Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Incident is currently locked. You will not be able to make changes to this Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                    Call LockIncident()

                Else

                    If CheckRecordLock = Session("LoginID") Then
                        NewObject = CreateObject("EasyAccess.biz")
                        RecordLock = NewObject.deleteRecordLock(CurrentIncidentID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                        NewObject = Nothing
                    End If

                    NewObject = CreateObject("EasyAccess.biz")

                    RecordLock = NewObject.getRecordLock(CurrentIncidentID, LoginID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    NewObject = Nothing

                    If RecordLock = False Then

                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Incident is currently locked. You will not be able to make changes to this Incident.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                        Call LockIncident()

                    Else

                        Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                    End If

                End If

                NewObject = CreateObject("EasyAccess.biz")

                ' The filter is built by appending the ID to the column name, so an ID of 42 gives
                ' ChangeID = 42, and the sort puts the highest ID first.
                RS = NewObject.EAGet("Change", "*", "ChangeID = " & CurrentIncidentID, 1, "ChangeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                IncidentID.Text = CurrentIncidentID

                IncidentLabel.Text = "Request " & CurrentIncidentID * -1

                If IsDBNull(RS.Fields("ChangeID").Value) <> True Then IncidentID.Text = RS.Fields("ChangeID").Value

                If IsDBNull(RS.Fields("StatusReason").Value) <> True Then StatusReason.Text = RS.Fields("StatusReason").Value

                If IsDBNull(RS.Fields("Submitter").Value) <> True Then Submitter.Text = RS.Fields("Submitter").Value

                If IsDBNull(RS.Fields("Summary").Value) <> True Then Summary.Text = RS.Fields("Summary").Value

                If IsDBNull(RS.Fields("CompletionType").Value) <> True Then Resolution.Text = RS.Fields("CompletionType").Value

                If IsDBNull(RS.Fields("Priority").Value) <> True Then Priority.Items(0).Text = RS.Fields("Priority").Value

                If IsDBNull(RS.Fields("Status").Value) <> True Then Status.Items(0).Text = RS.Fields("Status").Value

                If IsDBNull(RS.Fields("SLA").Value) <> True Then SLA.Items(0).Text = RS.Fields("SLA").Value

                If IsDBNull(RS.Fields("AssignedToGroup").Value) <> True Then AssignedToGroup.Items(0).Text = RS.Fields("AssignedToGroup").Value

                If IsDBNull(RS.Fields("AssignedTo").Value) <> True Then AssignedTo.Items(0).Text = RS.Fields("AssignedTo").Value

                If Trim(AssignedToGroup.SelectedItem.Value) <> "" Then

                    If IsDBNull(RS.Fields("AssignedTo").Value) <> True Then
                        AssignedTo.Items(0).Text = RS.Fields("AssignedTo").Value
                    Else
                        AssignedTo.Items(0).Text = " "
                    End If

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    Dim AssignedToAgent As String = AssignedTo.Items(0).Text

                    AssignedTo.Items.Clear()
                    AssignedTo.Items.Add(AssignedToAgent)

                    Do Until LookupRS.EOF
                        If LookupRS.Fields("AgentID").Value <> AssignedToAgent Then
                            AssignedTo.Items.Add(LookupRS.Fields("AgentID").Value)
                        End If
                        LookupRS.MoveNext()
                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                    AssignedTo.Items.Add(" ")

                    AssignedTo.Items(0).Text = AssignedToAgent

                End If

                If IsDBNull(RS.Fields("Tier1").Value) <> True Then

                    Product.Items.Clear()
                    Product.Items.Add(RS.Fields("Tier1").Value)
                    Product.Items.Add("")

                    NewObject = CreateObject("EasyAccess.biz")

                    ' The product, version, platform and database lookups in this branch are
                    ' requested under the Change module.
                    LookupRS = NewObject.getProductlist("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Product.Items.Add(LookupRS.Fields("Product").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                    ' Item 0's value is set to the stored Tier1, so the value posted back matches
                    ' the record.
                    Product.Items(0).Value = RS.Fields("Tier1").Value

                Else

                    Product.Items.Add("")

                End If

                ' Here the product test compares the raw text with a single space, while the
                ' platform and database steps compare trimmed text with an empty string.
                If IsDBNull(RS.Fields("Tier2").Value) = False And Product.SelectedItem.Text <> " " Then

                    Dim ProductName As String

                    ProductName = Product.SelectedItem.Text

                    Version.Items.Clear()
                    Version.Items.Add(RS.Fields("Tier2").Value)
                    Version.Items.Add(" ")

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getVersionList("Change", Replace(ProductName, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Version.Items.Add(LookupRS.Fields("Version").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Version.Items.Add(" ")

                End If

                If IsDBNull(RS.Fields("Tier3").Value) = False And Trim(Product.SelectedItem.Text) <> "" And Trim(Version.SelectedItem.Text) <> "" Then

                    Platform.Items.Clear()
                    Platform.Items.Add(RS.Fields("Tier3").Value)
                    Platform.Items.Add("")

                    ReDim PlatformArray(4)

                    If Trim(Product.SelectedItem.Text) <> "" Then
                        PlatformArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                    End If

                    If Version.SelectedItem.Text <> " " Then
                        PlatformArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                    End If

                    PlatformArray(2) = " "
                    PlatformArray(3) = " "

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getPlatformList("Change", PlatformArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Platform.Items.Add(LookupRS.Fields("Platform").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Platform.Items.Add(" ")

                End If

                If IsDBNull(RS.Fields("Tier4").Value) = False And Trim(Product.SelectedItem.Text) <> "" And Trim(Version.SelectedItem.Text) <> "" And Trim(Platform.SelectedItem.Text) <> "" Then

                    Database.Items.Clear()
                    Database.Items.Add(RS.Fields("Tier4").Value)
                    Database.Items.Add(" ")

                    ReDim DatabaseArray(4)

                    DatabaseArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                    DatabaseArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                    DatabaseArray(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                    DatabaseArray(3) = ""

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getDatabaseList("Change", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Database.Items.Add(LookupRS.Fields("DB").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Database.Items.Add(" ")

                End If

                RS.Close()

                NewObject = Nothing

                SaveIncident.Text = "Modify Request"

            End If

        End If

        ' Requisition branch. Records come from the Requisition table by RequisitionID and locks
        ' use the Requisition module, while the product, version, platform and database lookups
        ' are requested under the Incident module. The lock messages name a Requisition instead of
        ' an Incident.
        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then

            If Page.IsPostBack = False Then
                RequestType.SelectedIndex = 2
            End If

            If CurrentIncidentID Is Nothing = False And Page.IsPostBack = False Then

                Dim LoginID As String

                LoginID = Session("LoginID")

                If IsNothing(Session("RecordLockPreDefinedServiceRequestID")) = False Then

                    NewObject = CreateObject("EasyAccess.biz")

                    CheckRecordLock = NewObject.checkRecordLock(CurrentIncidentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    If CheckRecordLock = Session("LoginID") Then
                        RecordLock = NewObject.deleteRecordLock(CurrentIncidentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End If

                    NewObject = Nothing

                End If

                NewObject = CreateObject("EasyAccess.biz")

                CheckRecordLock = NewObject.checkRecordLock(CurrentIncidentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

                NewObject = Nothing

                If CheckRecordLock <> False And CheckRecordLock <> Session("LoginID") Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Requisition is currently locked. You will not be able to make changes to this Requisition.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                    Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                    Call LockIncident()

                Else

                    If CheckRecordLock = Session("LoginID") Then

                        NewObject = CreateObject("EasyAccess.biz")

                        RecordLock = NewObject.deleteRecordLock(CurrentIncidentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

                        NewObject = Nothing

                    End If

                    NewObject = CreateObject("EasyAccess.biz")

                    RecordLock = NewObject.getRecordLock(CurrentIncidentID, LoginID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    NewObject = Nothing

                    If RecordLock = False Then

                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Requisition is currently locked. You will not be able to make changes to this Requisition.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                        Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                        Call LockIncident()

                    Else

                        Session.Add("RecordLockPreDefinedServiceRequestID", CurrentIncidentID)

                    End If

                End If

                NewObject = CreateObject("EasyAccess.biz")

                ' This uses the same filter pattern as the Change branch: an ID of 42 gives
                ' RequisitionID = 42.
                RS = NewObject.EAGet("Requisition", "*", "RequisitionID = " & CurrentIncidentID, 1, "RequisitionID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                IncidentID.Text = CurrentIncidentID

                IncidentLabel.Text = "Request " & CurrentIncidentID * -1

                If IsDBNull(RS.Fields("RequisitionID").Value) <> True Then IncidentID.Text = RS.Fields("RequisitionID").Value

                If IsDBNull(RS.Fields("ResolutionSummary").Value) <> True Then Resolution.Text = RS.Fields("ResolutionSummary").Value

                If IsDBNull(RS.Fields("StatusReason").Value) <> True Then StatusReason.Text = RS.Fields("StatusReason").Value

                If IsDBNull(RS.Fields("Submitter").Value) <> True Then Submitter.Text = RS.Fields("Submitter").Value

                If IsDBNull(RS.Fields("Summary").Value) <> True Then Summary.Text = RS.Fields("Summary").Value

                If IsDBNull(RS.Fields("ResolutionSummary").Value) <> True Then Resolution.Text = RS.Fields("ResolutionSummary").Value

                If IsDBNull(RS.Fields("Priority").Value) <> True Then Priority.Items(0).Text = RS.Fields("Priority").Value

                If IsDBNull(RS.Fields("Status").Value) <> True Then Status.Items(0).Text = RS.Fields("Status").Value

                If IsDBNull(RS.Fields("SLAName").Value) <> True Then SLA.Items(0).Text = RS.Fields("SLAName").Value

                If IsDBNull(RS.Fields("AssignedToGroup").Value) <> True Then AssignedToGroup.Items(0).Text = RS.Fields("AssignedToGroup").Value

                If IsDBNull(RS.Fields("AssignedTo").Value) <> True Then AssignedTo.Items(0).Text = RS.Fields("AssignedTo").Value

                If Trim(AssignedToGroup.SelectedItem.Value) <> "" Then

                    If IsDBNull(RS.Fields("AssignedTo").Value) <> True Then
                        AssignedTo.Items(0).Text = RS.Fields("AssignedTo").Value
                    Else
                        AssignedTo.Items(0).Text = " "
                    End If

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.EAGet("GroupMembers, Groups, Agents", "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name", "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID ", 200, "GroupMembers.AgentID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    Dim AssignedToAgent As String = AssignedTo.Items(0).Text

                    AssignedTo.Items.Clear()
                    AssignedTo.Items.Add(AssignedToAgent)

                    Do Until LookupRS.EOF
                        If LookupRS.Fields("AgentID").Value <> AssignedToAgent Then
                            AssignedTo.Items.Add(LookupRS.Fields("AgentID").Value)
                        End If
                        LookupRS.MoveNext()
                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                    AssignedTo.Items.Add(" ")

                    AssignedTo.Items(0).Text = AssignedToAgent

                End If

                If IsDBNull(RS.Fields("Product").Value) <> True Then

                    Product.Items.Clear()
                    Product.Items.Add(RS.Fields("Product").Value)
                    Product.Items.Add("")

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Product.Items.Add(LookupRS.Fields("Product").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                    Product.Items(0).Value = RS.Fields("Product").Value

                Else

                    Product.Items.Add("")

                End If

                If IsDBNull(RS.Fields("Version").Value) = False And Product.SelectedItem.Text <> " " Then

                    Dim ProductName As String

                    ProductName = Product.SelectedItem.Text

                    Version.Items.Clear()
                    Version.Items.Add(RS.Fields("Version").Value)
                    Version.Items.Add(" ")

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getVersionList("Incident", Replace(ProductName, "'", "''"), Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Version.Items.Add(LookupRS.Fields("Version").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Version.Items.Add(" ")

                End If

                If IsDBNull(RS.Fields("Platform").Value) = False And Trim(Product.SelectedItem.Text) <> "" And Trim(Version.SelectedItem.Text) <> "" Then

                    Platform.Items.Clear()
                    Platform.Items.Add(RS.Fields("Platform").Value)
                    Platform.Items.Add("")

                    ReDim PlatformArray(4)

                    If Trim(Product.SelectedItem.Text) <> "" Then
                        PlatformArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                    End If

                    If Version.SelectedItem.Text <> " " Then
                        PlatformArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                    End If

                    PlatformArray(2) = " "
                    PlatformArray(3) = " "

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getPlatformList("Incident", PlatformArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Platform.Items.Add(LookupRS.Fields("Platform").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Platform.Items.Add(" ")

                End If

                If IsDBNull(RS.Fields("DB").Value) = False And Trim(Product.SelectedItem.Text) <> "" And Trim(Version.SelectedItem.Text) <> "" And Trim(Platform.SelectedItem.Text) <> "" Then

                    Database.Items.Clear()
                    Database.Items.Add(RS.Fields("DB").Value)
                    Database.Items.Add(" ")

                    ReDim DatabaseArray(4)

                    DatabaseArray(0) = Replace(Product.SelectedItem.Text, "'", "''")
                    DatabaseArray(1) = Replace(Version.SelectedItem.Text, "'", "''")
                    DatabaseArray(2) = Replace(Platform.SelectedItem.Text, "'", "''")
                    DatabaseArray(3) = ""

                    NewObject = CreateObject("EasyAccess.biz")

                    LookupRS = NewObject.getDatabaseList("Incident", DatabaseArray, Session("LoginType"), Session("LoginID"), Session.SessionID)

                    If LookupRS.EOF <> True Then
                        LookupRS.MoveFirst()
                    End If

                    Do Until LookupRS.EOF

                        Database.Items.Add(LookupRS.Fields("DB").Value)

                        LookupRS.MoveNext()

                    Loop

                    LookupRS.Close()

                    NewObject = Nothing

                Else

                    Database.Items.Add(" ")

                End If

                RS.Close()

                NewObject = Nothing

                SaveIncident.Text = "Modify Request"

            End If

        End If

        ' With an attribute ID in session on the first load, that single attribute of the open
        ' request is loaded into the request-field inputs. Only the Incident request type is
        ' handled here, and the query filters on module Incident, the record ID and the attribute
        ' ID, both appended from session as they are.
        If IsNothing(Session("RecordLockPreDefinedServiceRequestAttributeID")) = False And Page.IsPostBack = False Then

            NewObject = CreateObject("EasyAccess.biz")

            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

                RS = NewObject.EAGet("Attribute", "*", "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockPreDefinedServiceRequestID") & " AND AttributeID = " & Session("RecordLockPreDefinedServiceRequestAttributeID"), 99999, "AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID)

                ' When no row matches, the request-field inputs keep whatever they held.
                If RS.EOF <> True Then

                    If IsDBNull(RS.Fields("Attribute").Value) <> True Then RequestField.Text = RS.Fields("Attribute").Value

                    If IsDBNull(RS.Fields("AttributeValue").Value) <> True Then RequestFieldValue.Text = RS.Fields("AttributeValue").Value

                End If

                RS.Close()

                NewObject = Nothing

            End If

        End If

        ' Modify permission is checked on every request, postbacks included, against the module
        ' that matches the request type. The login ID has its quotes doubled first, and a refusal
        ' disables the save button.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Incident") = False Then

                SaveIncident.Enabled = False

            End If

        End If

        ' Change requests need Modify rights on the Change module.
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then

            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Change") = False Then

                SaveIncident.Enabled = False

            End If

        End If

        ' Requisition requests need Modify rights on the Requisition module.
        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then

            If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Requisition") = False Then

                SaveIncident.Enabled = False

            End If

        End If

        ' Request-field editing stays enabled only when a TryAndGetLock ID is in session (requisition
        ' templates keep request fields too). Otherwise the attribute controls and the Yes/No
        ' buttons are disabled.
        If IsNothing(Session("RecordLockPreDefinedServiceRequestIDTryAndGetLock")) = False Then
            ' The TryAndGetLock ID replaces the record ID from here on, so the -1 test below
            ' applies to it.
            CurrentIncidentID = Session("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
        Else
            RequestFieldsHeaderLabel.Enabled = False
            RequestFieldLabel.Enabled = False
            RequestFieldValueLabel.Enabled = False
            RequestField.Enabled = False
            RequestFieldValue.Enabled = False
            SaveAttribute.Enabled = False
            DeleteAttribute.Enabled = False
            Yes.Enabled = False
            No.Enabled = False
        End If

        ' This is the second -1 test, made after the possible swap. With no record open,
        ' CurrentIncidentID is Nothing, which does not equal -1, so loading continues.
        If CurrentIncidentID = -1 Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current Server License has expired. Please contact your .Biz Administrator.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub

        Else

            ' SetLoginView runs on every request. RestoreDirtyData runs only on the first request,
            ' after the record values have been copied in.
            Call SetLoginView()

            If Page.IsPostBack = False Then
                Call RestoreDirtyData()
            End If
            ' The grid page saved in session is applied before BindData, so the binding shows that
            ' page instead of the first one.
            If IsNothing(Session("ServiceRequestAttributesPageIndex")) = False Then
                DataGrid1.CurrentPageIndex = Session("ServiceRequestAttributesPageIndex")
            End If

            ' The attribute grid is bound and highlighted for every request type.
            BindData()

            ' A saved highlight index selects a row on the current page, and that row is then
            ' colored. The index must fall within the rows bound by BindData, because SelectedItem
            ' is read immediately afterwards.
            If IsNothing(Session("HighlightedPreDefinedServiceRequestAttributeID")) = False Then
                DataGrid1.SelectedIndex = Session("HighlightedPreDefinedServiceRequestAttributeID")
                DataGrid1.SelectedItem.BackColor = Color.LightSteelBlue
                DataGrid1.SelectedItem.ForeColor = Color.White
            End If

        End If


        ' This exit keeps a successful run from falling into the error handler below.
        Exit Sub

Err_Renamed:

        ' The handler passes the error number, the description and a location string to
        ' When_Error, and the page stays as far as it had been built.
        When_Error(Err.Number, Err.Description, "PreDefinedServiceRequests/RequestOffering/PreDefinedServiceRequest.aspx.vb Page_Load()")

        Exit Sub


    End Sub

End Class
