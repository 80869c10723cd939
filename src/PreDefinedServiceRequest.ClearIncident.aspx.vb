' Resets the pre-defined service request page to a blank incident and carries its field values
' across postbacks through session state. ClearIncident releases any record lock held in session
' and disables the attribute editors. It then refills the Status, Product, SLA, group and agent
' lists from ADODB recordsets returned by a late-bound business COM object, and calls BindData
' last. SaveDirtyData copies each field into session keys and RestoreDirtyData writes them back,
' so the two must use matching key names. ClearIncident, CheckPermissions and RestoreDirtyData
' trap errors only when the Tracing session value is "False", and then a failure silently ends the
' method.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Clears the form and reloads every lookup list from the business object, so the page shows a
    ''' fresh entry state however it was left.
    ''' </summary>
    Public Sub ClearIncident()
        ' With any other Tracing value, including a missing one, errors are not trapped and
        ' surface to the page instead of silently ending the reset.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' A lock ID is only present in session while this session holds a lock, so the delete call
        ' is skipped when nothing is locked.
        If Not IsNothing(Session("RecordLockPreDefinedServiceRequestID")) Then
            ' Release IncidentLock
            Dim RecordLockPreDefinedServiceRequestID, objBizLock
            Dim RecordLockStatus As String
            RecordLockPreDefinedServiceRequestID = Session("RecordLockPreDefinedServiceRequestID")
            objBizLock = CreateObject("EasyAccess.biz")
            ' The delete passes the record ID with the "Incident" type plus login type, login ID
            ' and session ID, the same credential set every business call here uses.
            RecordLockStatus = objBizLock.deleteRecordLock(RecordLockPreDefinedServiceRequestID, "Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBizLock = Nothing
            Session.Remove("RecordLockPreDefinedServiceRequestID")
        End If

        UnLockIncident()
        StatusReason.Text = ""

        ' These keys are removed unconditionally, so they end up cleared whether or not the lock
        ' block above ran.
        Session.Remove("RecordLockPreDefinedServiceRequestID")
        Session.Remove("RecordLockPreDefinedServiceRequestIDTryAndGetLock")
        Session.Remove("RecordLockPreDefinedServiceRequestAttributeID")
        Session.Remove("HighlightedPreDefinedServiceRequestAttributeID")

        ' Attribute editing controls are disabled while SLA and Resolution are re-enabled, so the
        ' blank form accepts incident fields but no attribute edits.
        RequestFieldsHeaderLabel.Enabled = False
        RequestFieldLabel.Enabled = False
        RequestFieldValueLabel.Enabled = False
        RequestField.Enabled = False
        RequestFieldValue.Enabled = False
        SaveAttribute.Enabled = False
        DeleteAttribute.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        SLA.Enabled = True
        SLALabel.Enabled = True
        Resolution.Enabled = True
        ResolutionLabel.Enabled = True


        ' Summary Fields
        Summary.Text = ""

        ' Blanks the first priority entry and selects the fourth, so the Priority list must
        ' already hold at least four items.
        Priority.Items(0).Text = " "
        Priority.SelectedIndex = 3

        Dim rs As ADODB.Recordset
        Dim bizObject
        ' This new Recordset is replaced at once by the one the business object returns.
        rs = New ADODB.Recordset()
        Status.Items.Clear()
        ' A blank first entry is added, so index 0 of the rebuilt list means no status chosen.
        Status.Items.Add(" ")
        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getStatusList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' MoveFirst runs only for a non-empty recordset; an empty one leaves just the blank item.
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            ' Rows with a null status are skipped instead of adding an empty item.
            If Not IsDBNull(rs.Fields("Status").Value) Then
                Status.Items.Add(rs.Fields("Status").Value)
            End If
            rs.MoveNext()
        Loop

        ' Each recordset is closed and the object released before the variables are reused for the
        ' next list.
        rs.Close()
        bizObject = Nothing

        ' Items(0) would raise an error on an empty list, so the SLA entry is only touched when
        ' one exists; the list is rebuilt further down anyway.
        If SLA.Items.Count > 0 Then

            SLA.Items(0).Text = " "
            SLA.SelectedIndex = 0

        End If

        Product.Items.Add("")
        Product.Items(0).Text = ""


        ' These three lists are cleared here and below get only a single blank entry, with no data
        ' loaded for them in this method.
        Version.Items.Clear()
        Platform.Items.Clear()
        Database.Items.Clear()

        Resolution.Text = ""

        ' Unlike SLA, this index is not guarded: an empty AssignedTo list raises an error, and
        ' with tracing off the reset stops before the lists below are reloaded. AssignedToGroup
        ' below has the same requirement.
        AssignedTo.Items(0).Text = " "
        AssignedTo.SelectedIndex = 0


        'Incident Fields

        'assignedgroup
        AssignedToGroup.Items(0).Text = " "
        AssignedToGroup.SelectedIndex = 0

        IncidentID.Text = ""
        IncidentLabel.Text = ""

        SaveIncident.Text = "Save"

        ' Delete stays unavailable on the blank form.
        DeleteIncident.Enabled = False

        ' Add Lists here

        ' Product
        Product.Items.Clear()
        ' The earlier blank item is discarded by the Clear, so this is the only blank entry ahead
        ' of the product rows.
        Product.Items.Add("")

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getProductlist("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            Product.Items.Add(rs.Fields("Product").Value)
            rs.MoveNext()
        Loop

        rs.Close()
        bizObject = Nothing

        ' Version
        Version.Items.Clear()
        Version.Items.Add(" ")

        ' Platform
        Platform.Items.Clear()
        Platform.Items.Add(" ")

        ' Database
        Database.Items.Clear()
        Database.Items.Add(" ")

        ' SLA
        SLA.Items.Clear()
        SLA.Items.Add(" ")

        ' The SLA list is filled from the short list, using each row's SLAName.
        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getSLAShortList("Incident", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            SLA.Items.Add(rs.Fields("SLAName").Value)
            rs.MoveNext()
        Loop

        rs.Close()
        bizObject = Nothing

        AssignedToGroup.Items.Clear()
        AssignedToGroup.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        ' Group and agent lists take no record type, unlike the status, product and SLA calls.
        rs = bizObject.getGroupNameList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rs.EOF Then rs.MoveFirst()
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("GroupName").Value) Then
                AssignedToGroup.Items.Add(rs.Fields("GroupName").Value)
            End If
            rs.MoveNext()
        Loop

        rs.Close()
        bizObject = Nothing

        AssignedTo.Items.Clear()
        AssignedTo.Items.Add(" ")

        bizObject = CreateObject("EasyAccess.biz")
        rs = bizObject.getAgentList(Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The agent loop sits inside the EOF check, which gives the same result as the other
        ' lists: an empty recordset leaves only the blank item.
        If Not rs.EOF Then
            rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("AgentID").Value) Then
                    AssignedTo.Items.Add(rs.Fields("AgentID").Value)
                End If
                rs.MoveNext()
            Loop

        End If

        rs.Close()
        bizObject = Nothing

        RequestField.Text = ""
        RequestFieldValue.Text = ""

        ' Clearing the saved request field values keeps RestoreDirtyData from writing them back
        ' onto the blank form.
        Session.Remove("RecordLockPreDefinedServiceRequestAttributeID")
        Session.Remove("RecordLockServiceRequestAttributeIDTryAndGetLock")
        Session.Remove("ServiceRequestRequestField")
        Session.Remove("ServiceRequestRequestFieldValue")

        Session.Remove("RecordLockPreDefinedServiceRequestType")
        ' Request type returns to its first entry and is made editable again.
        RequestType.SelectedIndex = 0

        RequestType.Enabled = True

        ' BindData runs last, after every list is rebuilt and the session keys are cleared.
        BindData()
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("SelectServiceRequest.aspx")
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The redirect target comes from the ConsolePage session value.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent holds the given permission for the given module.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' For LDAP logins the login type itself replaces the agent ID, so permissions are looked
        ' up per login type rather than per agent; for example an "LDAP-Contact" login always
        ' checks "LDAP-Contact".
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim PermissionGranted As Boolean
        Dim objBiz
        objBiz = CreateObject("EasyAccess.biz")
        PermissionGranted = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If the call fails with tracing off, the handler ends the function before this assignment
        ' and it returns False, the Boolean default.
        CheckPermissions = PermissionGranted
        objBiz = Nothing
        Exit Function
ErrorHandler:
    End Function

    Sub SaveDirtyData()
        ' Unlike the other methods, errors are always trapped here. SelectedItem is Nothing on an
        ' empty list, so that field is skipped and the later fields are still saved.
        On Error GoTo ErrorHandler
        If Not IsNothing(Summary.Text) Then
            Session.Remove("PreDefinedServiceRequestSummary")
            Session.Add("PreDefinedServiceRequestSummary", Summary.Text)
        End If
        ' Each list saves the selected item's Text, which RestoreDirtyData later writes back as
        ' display text.
        If Not IsNothing(Priority.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestPriority")
            Session.Add("PreDefinedServiceRequestPriority", Priority.SelectedItem.Text)
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestStatus")
            Session.Add("PreDefinedServiceRequestStatus", Status.SelectedItem.Text)
        End If
        If Not IsNothing(SLA.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestSLA")
            Session.Add("PreDefinedServiceRequestSLA", SLA.SelectedItem.Text)
        End If
        If Not IsNothing(Product.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestProduct")
            Session.Add("PreDefinedServiceRequestProduct", Product.SelectedItem.Text)
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestVersion")
            Session.Add("PreDefinedServiceRequestVersion", Version.SelectedItem.Text)
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestPlatform")
            Session.Add("PreDefinedServiceRequestPlatform", Platform.SelectedItem.Text)
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestDatabase")
            Session.Add("PreDefinedServiceRequestDatabase", Database.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestAssignedToGroup")
            Session.Add("PreDefinedServiceRequestAssignedToGroup", AssignedToGroup.SelectedItem.Text)
        End If
        If Not IsNothing(AssignedTo.SelectedItem) Then
            Session.Remove("PreDefinedServiceRequestAssignedTo")
            Session.Add("PreDefinedServiceRequestAssignedTo", AssignedTo.SelectedItem.Text)
        End If
        If Not IsNothing(Resolution.Text) Then
            Session.Remove("PreDefinedServiceRequestResolution")
            Session.Add("PreDefinedServiceRequestResolution", Resolution.Text)
        End If

        ' Both the field name and its value are stored under ServiceRequest keys, which
        ' ClearIncident also removes.
        If Not IsNothing(RequestField.Text) Then
            Session.Remove("ServiceRequestRequestField")
            Session.Add("ServiceRequestRequestField", RequestField.Text)
        End If

        If Not IsNothing(RequestField.Text) Then
            Session.Remove("ServiceRequestRequestFieldValue")
            Session.Add("ServiceRequestRequestFieldValue", RequestFieldValue.Text)
        End If
        Exit Sub
ErrorHandler:
    End Sub


    ''' <summary>
    ''' Writes the values saved by SaveDirtyData back into the controls, skipping any field whose
    ''' session key is absent.
    ''' </summary>
    Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Not IsNothing(Session("PreDefinedServiceRequestSummary")) Then
            Summary.Text = Session("PreDefinedServiceRequestSummary")
        End If
        ' Priority, Status, SLA and Product have no empty-list guard: on an empty list
        ' SelectedItem is Nothing, the assignment fails, and with tracing off every later field is
        ' left unrestored.
        If Not IsNothing(Session("PreDefinedServiceRequestPriority")) Then
            ' Instead of searching for the saved entry, item 0 is selected and its text
            ' overwritten, so the list shows the saved value in the first slot.
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session("PreDefinedServiceRequestPriority")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestStatus")) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = Session("PreDefinedServiceRequestStatus")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestSLA")) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = Session("PreDefinedServiceRequestSLA")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestProduct")) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = Session("PreDefinedServiceRequestProduct")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestVersion")) Then
            ' An empty list gets a blank item first so index 0 exists; for example an empty
            ' Version list ends with one item showing the saved version text.
            If Version.Items.Count < 1 Then
                Version.Items.Add("")
            End If
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = Session("PreDefinedServiceRequestVersion")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestPlatform")) Then
            If Platform.Items.Count < 1 Then
                Platform.Items.Add("")
            End If
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = Session("PreDefinedServiceRequestPlatform")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestDatabase")) Then
            If Database.Items.Count < 1 Then
                Database.Items.Add("")
            End If
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = Session("PreDefinedServiceRequestDatabase")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestAssignedToGroup")) Then
            If AssignedToGroup.Items.Count < 1 Then
                AssignedToGroup.Items.Add("")
            End If
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = Session("PreDefinedServiceRequestAssignedToGroup")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestAssignedTo")) Then
            If AssignedTo.Items.Count < 1 Then
                AssignedTo.Items.Add("")
            End If
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = Session("PreDefinedServiceRequestAssignedTo")
        End If
        If Not IsNothing(Session("PreDefinedServiceRequestResolution")) Then
            Resolution.Text = Session("PreDefinedServiceRequestResolution")
        End If

        ' The request field name and value are restored last, from the keys SaveDirtyData filled
        ' from RequestField and RequestFieldValue.
        If Not IsNothing(Session("ServiceRequestRequestField")) Then
            RequestField.Text = Session("ServiceRequestRequestField")
        End If
        If Not IsNothing(Session("ServiceRequestRequestFieldValue")) Then
            RequestFieldValue.Text = Session("ServiceRequestRequestFieldValue")
        End If
        Exit Sub
ErrorHandler:
    End Sub
End Class
