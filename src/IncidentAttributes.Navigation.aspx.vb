Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class IncidentAttributes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Clears the session keys that hold the current attribute's form state, so the next load
    ''' starts with no record selected. The incident itself stays selected because
    ''' "RecordLockIncidentID" is not removed. Both the normal path and any trapped error end at the
    ''' handler label below.
    ''' </summary>
    Private Sub ClearDirtyData()
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Session.Remove("IncidentID")
        Session.Remove("IncidentAttributes_AttributeID")
        Session.Remove("IncidentAttributes_DBID")
        Session.Remove("IncidentAttributes_AttributesList_Text")
        Session.Remove("IncidentAttributes_AttributesList_Value")
        Session.Remove("IncidentAttributes_ValuesList_Value")
        Session.Remove("IncidentAttributes_ValuesList_Text")
        Session.Remove("IncidentAttributes_Attribute")
        Session.Remove("IncidentAttributes_AttributeValue")
        ' Session keys are matched without regard to case, so this is the same key that Page_Load
        ' reads as "RecordLockIncidentAttributeID". Removing it stops Page_Load from reloading
        ' that record into the form.
        Session.Remove("RecordlockIncidentAttributeID")
        Session.Remove("HighlightedIncidentAttributeID")
' The normal path falls through into this label as well, so reaching it does not mean an error
' happened.
vbErrorHandler:   
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click
        ' Errors jump to the handler, which exits quietly, unless Tracing is "False". In that case
        ' error handling is switched off and errors propagate.
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' An empty DBID means no saved attribute is loaded in the form, and the delete filter
        ' needs its numeric ID.
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Request Field to Delete."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Localized text is looked up as language plus phrase, for example "English Are you
        ' Sure?". This first click only asks for confirmation; Yes_Click deletes and No_Click
        ' cancels.
        DeleteAttribute.Text = Application.Item(Session("Language") & " Are you Sure?")
        ' Delete stays disabled while Yes and No are live, so a second Delete cannot start another
        ' confirmation. Yes_Click and No_Click both restore this state.
        DeleteAttribute.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' A missing LoggedIn key is treated as an expired session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim bizObject As Object, CommandText As String, Results As String, objData As DataSet, objRow As DataRow
        Dim count As Integer
        ' Val reads the leading number of the text, so "17" gives 17 and an empty box gives 0.
        ' Because the value is numeric, it can be concatenated into the filter without quotes.
        CommandText = "AttributeID = " & Val(DBID.Text)
        ' A fresh BizClass.NET instance is created for each call and released by setting the
        ' variable to Nothing.
        bizObject = CreateObject("BizClass.NET")
        Results = bizObject.EADelete("Attribute", CommandText, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        ' The list is rebuilt with a leading blank item so that nothing is preselected. Unlike
        ' Page_Load, which fills it from PreDefinedAttribute names, this fills it from the
        ' attribute names that still exist for this incident.
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")
        'Populate Attributes from Database
        bizObject = CreateObject("BizClass.NET")
        objData = bizObject.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Incident' AND EAModuleID = " & Session("RecordlockIncidentID") & " ORDER BY Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each objRow In objData.Tables(0).Rows
            AttributesList.Items.Add(New ListItem(objRow("Attribute").ToString, objRow("Attribute").ToString))
        Next
        objData.Dispose()
        bizObject = Nothing
        ' The audit row is written only when Auditing is "Enabled". Only the first eight of the
        ' 256 slots are filled.
        If Session("Auditing") = "Enabled" Then
            Dim auditData(255) As Object
            auditData(0) = "ID = " & Session("RecordLockIncidentID")
            auditData(1) = "AuditField = 'Service Request Field'"
            auditData(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            auditData(3) = "Action = 'Delete'"
            auditData(4) = "EAModule = 'Incident'"
            Dim dtNow As Date = Now
            ' The date parts are not zero-padded, so month 3 and hour 9 produce "-3-" and " 9:" in
            ' the string.
            auditData(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            ' BeforeValue comes from the session copy that Page_Load stored when this record was
            ' opened. AfterValue is empty because the record is gone.
            auditData(6) = "BeforeValue = '" & Replace(Session("IncidentAttributeBeforeValue"), "'", "''") & "'"
            auditData(7) = "AfterValue = ''"
            bizObject = CreateObject("BizClass.NET")
            Results = bizObject.EASave("Audit", "AuditID", auditData, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing
        End If
        ' Session state is cleared before BindData runs, so the deleted row's ID is no longer held
        ' when the grid is rebound.
        Me.Clear_Info()
        Me.ClearDirtyData()
        Me.BindData()

        Me.SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Session.Remove("HighlightedIncidentAttributeID")

        ' These steps return the buttons to the same state that No_Click sets.
        Me.DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        Me.DeleteAttribute.Enabled = True
        Me.Yes.Enabled = False
        Me.No.Enabled = False

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub Search_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Search.Click
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Dim str As String
        ' The filter always starts scoped to the current incident, and each non-empty box adds a
        ' LIKE clause with single quotes doubled. For example, Attribute "Size" and value "Big" on
        ' incident 42 give "EAModule = 'Incident' AND EAModuleID = 42 And Attribute LIKE '%Size%'
        ' And AttributeValue LIKE '%Big%'".
        str = "EAModule = 'Incident' AND EAModuleID = " & Session("RecordlockIncidentID")
        Dim strAnd As String
        strAnd = " And "
        If Len(Trim(Attribute.Text)) <> 0 Then
            If str = "" Then
                str = "Attribute LIKE '%" & Replace(Trim(Attribute.Text), "'", "''") & "%'"
            Else
                str = str & strAnd & "Attribute LIKE '%" & Replace(Trim(Attribute.Text), "'", "''") & "%'"
            End If
        End If
        If Len(Trim(AttributeValueTextBox.Text)) <> 0 Then
            If str = "" Then
                str = "AttributeValue LIKE '%" & Replace(Trim(AttributeValueTextBox.Text), "'", "''") & "%'"
            Else
                str = str & strAnd & "AttributeValue LIKE '%" & Replace(Trim(AttributeValueTextBox.Text), "'", "''") & "%'"
            End If
        End If
        If str = "" Then
            str = "EAModule = 'Incident' AND EAModuleID = " & Session("RecordlockIncidentID")
        End If
        ' The criteria are passed to BindData through the session. Page_Load overwrites this key
        ' on every request that has an incident ID, so the search filter holds only for this
        ' request's bind.
        Session.Remove("AttributeSearchCriteria")
        Session.Add("AttributeSearchCriteria", str)
        Me.BindData()

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Function SetLoginView()
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        If Session("LoginType") = "Contact" Then
        End If
        ' Permission checks run for the Read, Create and Delete actions on Incident, with quotes
        ' in the login ID doubled.
        Me.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident")
        Me.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident")
        Me.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident")
vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Function
    End Function
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' Form values are saved to the session before leaving, so they can be restored when the
        ' user comes back to this page.
        Me.SaveDirtyData()
        Response.Redirect("Audit.aspx")

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' Cancels the delete confirmation by giving the Delete button its label back and disabling
        ' Yes and No.
        Me.DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        Me.DeleteAttribute.Enabled = True
        Me.Yes.Enabled = False
        Me.No.Enabled = False

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Me.SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' The session is abandoned before the redirect, so the login page starts with no session
        ' state.
        Session.Abandon() 'Associate User Logout
        Response.Redirect("Login.aspx")

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Unlike the handlers that set up On Error, this one and the other short navigation handlers
    ''' have no local error handling, so a failure in SaveDirtyData propagates.
    ''' </summary>
    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Move to Incident
        Me.SaveDirtyData()
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        'Move to Impacted Areas
        Me.SaveDirtyData()
        Response.Redirect("IncidentImpactedAreas.aspx")
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        'Move to Worklogs
        Me.SaveDirtyData()
        Response.Redirect("Worklog.aspx")
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        'Move to Resolution
        Me.SaveDirtyData()
        Response.Redirect("IncidentResolution.aspx")
    End Sub

    Private Sub Attach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Move to Attachments
        Me.SaveDirtyData()
        Response.Redirect("Attachments.aspx")
    End Sub

    Private Sub IncidentAssociations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Move to IncidentAssociations
        Me.SaveDirtyData()
        Response.Redirect("IncidentAssociations.aspx")
    End Sub
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        'Move to Incident
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Me.SaveDirtyData()
        Response.Redirect("Incident.aspx")

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        'Move to Attachments
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Me.SaveDirtyData()
        Response.Redirect("Attachments.aspx")

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        'Move to Associations
        On Error GoTo vbErrorHandler
        If Session("Tracing") = "False" Then On Error GoTo 0
        Me.SaveDirtyData()
        Response.Redirect("IncidentAssociations.aspx")

vbErrorHandler:
        If Session("Tracing") = "False" Then On Error GoTo 0
        Exit Sub
    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        ' This handler leaves without calling SaveDirtyData, so unsaved form values are not kept
        ' for a return visit.
        Response.Redirect("IncidentConsole.aspx")
    End Sub

End Class
