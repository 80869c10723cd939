' Handles the postback events of the service request page. It saves one request field (attribute)
' row through the EasyAccess.biz component and writes an audit row when the value has changed. It
' also redirects to other pages and switches the form between incident, change and requisition
' modes. Handlers share state through Session keys: RecordLockIncidentAttributeID picks the
' attribute row to update, and RecordLockPreDefinedServiceRequestType holds the mode that later
' handlers and redirects read. Column values go to the component as "Column = value" SQL fragments
' in an object array, with single quotes doubled.
Imports System.Web.UI
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Web.Caching
Imports System.Web
Imports System.Security.Cryptography
Imports System.Security.Cryptography.CryptoStream
Imports System.Security.Cryptography.DESCryptoServiceProvider
Imports CrystalDecisions.CrystalReports.Engine


Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    Private Sub SaveAttributeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttributeButton.Click
        ' When Tracing is "False", any runtime error jumps to L0 and the rest of the handler,
        ' including the redirect, is skipped; the error is then shown in a message.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim AgentName As String
        ' Fragments sit in fixed slots. Slots 2 and 3 are never set, and slots 7 and 8 stay
        ' Nothing when LoginID is blank, so the component receives a sparse 256-slot array.
        Dim FieldValues(255) As Object
        Dim SaveResult As Boolean
        Dim UpdateResult As VariantType
        Dim EasyAccessObject As Object
        Dim AttributeRecordSet As New ADODB.Recordset
        ' SaveDirtyData runs on every click, even when no attribute ID is in the session.
        SaveDirtyData()
        Dim AttributeID As VariantType
        Dim WhereClause As String
        Dim DateString As String
        Dim SubmitterName As Object

        ' The ID is concatenated unquoted into the where clause, so the update only runs when the
        ' session value is numeric.
        If Not IsNothing(Session("RecordLockIncidentAttributeID")) AndAlso IsNumeric(Session("RecordLockIncidentAttributeID")) Then
            If Trim(RequestField.Text).Length <> 0 Then
                ' The text is trimmed and its quotes are doubled, so O'Neil is stored as
                ' 'O''Neil'. Blank input stores an empty string, not NULL.
                FieldValues(0) = "Attribute = '" & Replace(Trim(RequestField.Text), "'", "''") & "'"
            Else
                FieldValues(0) = "Attribute = ''"
            End If
            If Trim(RequestFieldValue.Text).Length <> 0 Then
                FieldValues(1) = "AttributeValue = '" & Replace(Trim(RequestFieldValue.Text), "'", "''") & "'"
            Else
                FieldValues(1) = "AttributeValue = ''"
            End If
            FieldValues(4) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            If Not Trim(DateTime.Now).Length = 0 And IsDate(DateTime.Now) Then
                DateString = ""
                Dim dtNow As Date = DateTime.Now
                ' Parts are not zero-padded, so a time of 09:07:03 is written as 9:7:3.
                DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                FieldValues(5) = "CreateDate = '" & Trim(DateString) & "'"
            Else
                FieldValues(5) = "CreateDate = NULL"
            End If
            If Not Trim(DateTime.Now).Length = 0 And IsDate(DateTime.Now) Then
                DateString = ""
                ' The clock is read again here, so LastModifiedDate can differ from CreateDate
                ' when a second boundary passes between the two reads.
                Dim dtNow As Date = DateTime.Now
                DateString = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                FieldValues(6) = "LastModifiedDate = '" & Trim(DateString) & "'"
            Else
                FieldValues(6) = "LastModifiedDate = NULL"
            End If
            ' Submitter and LastModifiedBy are only included when LoginID is not blank.
            If Trim(Session("LoginID")).Length <> 0 Then
                SubmitterName = Trim(Session("LoginID"))
                FieldValues(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            If Trim(Session("LoginID")).Length <> 0 Then
                FieldValues(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            WhereClause = "AttributeID = " & Session("RecordLockIncidentAttributeID")
            AgentName = Replace(Session("LoginID"), "'", "''")
            AttributeID = Session("RecordLockIncidentAttributeID")
            EasyAccessObject = CreateObject("EasyAccess.biz")
            ' EAUpdate gets the row ID, the table name "Attribute", the where clause and the
            ' fragment array, plus the login details that every component call carries.
            UpdateResult = EasyAccessObject.EAUpdate(AttributeID, "Attribute", WhereClause, AgentName, FieldValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EasyAccessObject = Nothing
            Session.Remove("RecordLockIncidentAttributeID")
            ' The key is re-stored from AttributeID, so it stays set for the notification check
            ' and for later postbacks.
            Session.Add("RecordLockIncidentAttributeID", AttributeID)
            EasyAccessObject = CreateObject("EasyAccess.biz")
            ' Notification criteria are checked only after the update, so they see the saved
            ' values.
            SaveResult = EasyAccessObject.CheckNotificationCriteria(AttributeID, Replace(Session("LoginID"), "'", "''"), "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            EasyAccessObject = Nothing
        End If

        ' A selected grid row's first cell becomes the attribute ID. This runs after the update,
        ' so it only affects the next save.
        If Not IsNothing(DataGrid1.SelectedItem) Then
            Session.Remove("RecordLockIncidentAttributeID")
            Session.Add("RecordLockIncidentAttributeID", DataGrid1.SelectedItem.Cells(0).Text.ToString())
        End If

        ' The comparison uses the untrimmed text while the saved value is trimmed. A change made
        ' only in surrounding spaces therefore still writes an audit row.
        If Session("Auditing") = "Enabled" AndAlso Session("ServiceRequestFieldBeforeValue") <> RequestFieldValue.Text Then
            Dim AuditFields(255) As Object
            ' Audit rows are keyed by the service request ID, not the attribute ID.
            AuditFields(0) = "ID = " & Session("RecordLockServiceRequestID")
            AuditFields(1) = "AuditField = '" & Replace(RequestField.Text, "'", "''") & "'"
            AuditFields(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditFields(3) = "Action = 'Modify'"
            ' Any type other than "Incident Request", including requisitions, is logged under
            ' module Change.
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
                AuditFields(4) = "EAModule = 'Incident'"
            Else
                AuditFields(4) = "EAModule = 'Change'"
            End If
            Dim dtNow As Date = Now
            AuditFields(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            AuditFields(6) = "BeforeValue = '" & Replace(Session("ServiceRequestFieldBeforeValue"), "'", "''") & "'"
            AuditFields(7) = "AfterValue = '" & Replace(RequestFieldValue.Text, "'", "''") & "'"
            EasyAccessObject = CreateObject("EasyAccess.biz")
            SaveResult = EasyAccessObject.EASave("Audit", "AuditID", AuditFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EasyAccessObject = Nothing
        End If

        BindData()
        ' Response.Redirect ends the request with a ThreadAbortException. With error trapping on,
        ' that jumps to L0, where it is ignored and no message is shown.
        Response.Redirect("ServiceRequest.aspx")
L0:
        ' Double quotes are doubled and CR/LF become spaces so the text fits one VBScript string
        ' literal. For example, Bad "x" becomes Bad ""x"".
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Private Sub SubmitSurvey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitSurvey.Click
        ' Each Redirect ends the response, so the plain Survey.aspx redirect is only reached when
        ' the type is neither incident nor change.
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            Response.Redirect("Survey.aspx?EAModule=Incident&EAModuleID=" & Session("RecordLockServiceRequestID"))
        End If
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
            Response.Redirect("Survey.aspx?EAModule=Change&EAModuleID=" & Session("RecordLockServiceRequestID"))
        End If
        Response.Redirect("Survey.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub StartPreDefined_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartPreDefined.Click
        Response.Redirect("SelectServiceRequest.aspx")
    End Sub

    Protected Sub RequestType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RequestType.SelectedIndexChanged
        ' With trapping on, an error skips to L0, which only closes the recordset and shows no
        ' message.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim SelectedStatus As String
        Dim EasyAccessObject As Object
        Dim StatusRecordSet As New ADODB.Recordset

        ' Choosing Incident only sets the mode. It neither rebuilds the status list nor re-enables
        ' controls that a Requisition choice disabled.
        If RequestType.SelectedValue = "Incident" Then
            Session.Remove("RecordLockPreDefinedServiceRequestType")
            Session.Add("RecordLockPreDefinedServiceRequestType", "Incident Request")
        End If

        If RequestType.SelectedValue = "Change" Then
            Session.Remove("RecordLockPreDefinedServiceRequestType")
            Session.Add("RecordLockPreDefinedServiceRequestType", "Change Request")
            If Not IsNothing(Status.SelectedItem) Then
                SelectedStatus = Status.SelectedItem.Text
            End If
            ' The list is rebuilt with a blank first entry, so no status stays selected after the
            ' switch.
            Status.Items.Clear()
            Status.Items.Add(" ")
            EasyAccessObject = CreateObject("EasyAccess.biz")
            StatusRecordSet = EasyAccessObject.getStatusList("Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' On an empty recordset EOF is already true, so MoveFirst is skipped and the loop adds
            ' nothing.
            If Not StatusRecordSet.EOF Then
                StatusRecordSet.MoveFirst()
            End If
            While Not StatusRecordSet.EOF
                Status.Items.Add(StatusRecordSet.Fields("Status").Value)
                StatusRecordSet.MoveNext()
            End While
            StatusRecordSet.Close()
            EasyAccessObject = Nothing
        End If

        If RequestType.SelectedValue = "Requisition" Then
            ' Requisition mode disables request field editing, saving and navigation, so
            ' attributes cannot be saved in this mode.
            SLA.Enabled = False
            SLALabel.Enabled = False
            Resolution.Enabled = False
            ResolutionLabel.Enabled = False
            RequestFieldDescriptionLabel.Enabled = False
            RequestFieldValue.Enabled = False
            AddNewSetOfRequestFields.Enabled = False
            PreviousButton.Enabled = False
            SaveAttributeButton.Enabled = False
            NextButton.Enabled = False
            FinishRequest.Enabled = False
            RequestFieldHeaderLabel.Enabled = False
            Session.Remove("RecordLockPreDefinedServiceRequestType")
            Session.Add("RecordLockPreDefinedServiceRequestType", "Requisition Request")
            Status.Items.Clear()
            Status.Items.Add(" ")
            EasyAccessObject = CreateObject("EasyAccess.biz")
            StatusRecordSet = EasyAccessObject.getStatusList("Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not StatusRecordSet.EOF Then
                StatusRecordSet.MoveFirst()
            End If
            While Not StatusRecordSet.EOF
                Status.Items.Add(StatusRecordSet.Fields("Status").Value)
                StatusRecordSet.MoveNext()
            End While
            StatusRecordSet.Close()
            EasyAccessObject = Nothing
        End If

        ' Labels follow the session mode, not the selected value, so any other selection keeps the
        ' previous mode's labels. The Application key is the language plus a suffix; Language
        ' "English" reads "English Resolution Date".
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            ResolutionDateLabel.Text = Application(Session("Language") & " Resolution Date")
            StartDateLabel.Text = Application(Session("Language") & " Start Date")
            ResolutionDate.ReadOnly = True
            StartDate.ReadOnly = True
        End If

        ' Change mode uses fixed English labels and makes both date boxes editable.
        If Session("RecordLockPreDefinedServiceRequestType") = "Change Request" Then
            ResolutionDateLabel.Text = "Planned End"
            StartDateLabel.Text = "Planned Start"
            ResolutionDate.ReadOnly = False
            StartDate.ReadOnly = False
        End If

        If Session("RecordLockPreDefinedServiceRequestType") = "Requisition Request" Then
            ResolutionDateLabel.Text = Application(Session("Language") & " Resolution Date")
            StartDateLabel.Text = Application(Session("Language") & " Start Date")
            ResolutionDate.ReadOnly = True
            StartDate.ReadOnly = True
        End If
L0:
        ' The normal path also falls through L0. The recordset is closed only while its State
        ' still includes adStateOpen, because it is already closed after a status load and never
        ' opened for Incident.
        If Not IsNothing(StatusRecordSet) AndAlso (StatusRecordSet.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
            StatusRecordSet.Close()
        End If
    End Sub

End Class
