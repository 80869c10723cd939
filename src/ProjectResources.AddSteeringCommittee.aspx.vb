Imports System.Web.UI.WebControls

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves a steering-committee row in ProjectResource and then adds the agent to the group held
    ''' in Session("RecordLockSteeringCommitteeID"). The steps match the individual save, except
    ''' that the group insert here runs after both an insert and an update.
    ''' </summary>
    Private Sub AddSteeringCommitteeResource_Click(sender As Object, e As System.EventArgs) Handles AddSteeringCommitteeResource.Click
        ' scgid holds the group ID and stays empty when the session key is absent.
        Dim scgid
        If Session("Tracing") = "False" Then
            ' With tracing off, an error skips to Err_Handler and ends the click silently. With
            ' tracing on, errors propagate to the page.
            On Error GoTo Err_Handler
        End If
        'Check Permissions
        Dim bizObj As New bizClass
        Dim objectHandle

        ' The permission check runs before the login and field checks. A user without Modify
        ' rights on Project sees only the localized message.
        If bizObj.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            bizObj = Nothing
            Exit Sub
        End If
        bizObj = Nothing
        ' The redirect ends the request, so no later step runs for a session without a login.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The agent is the only required field.
        If Trim(scAgentList.SelectedItem.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' A blank rate is allowed and is omitted from the saved fields. Only non-blank text has to
        ' pass IsNumeric.
        If Trim(scStandardRate.Text) <> "" Then
            If IsNumeric(scStandardRate.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Standard Rate as a Number, example 50.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        If Trim(scOvertimeRate.Text) <> "" Then
            If IsNumeric(scOvertimeRate.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Overtime rate as a Number, example 75.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        ' The fragments use the same slots as the individual save: type, name, standard rate,
        ' overtime rate, status, booking type, role and project. Unset slots stay empty.
        Dim strFields(255)
        Dim rst As New ADODB.Recordset
        If Not IsNothing(Session("RecordLockSteeringCommitteeID")) Then
            scgid = Session("RecordLockSteeringCommitteeID")
        End If
        ' The ResourceType value separates these rows from the 'Project Player' and 'Asset' rows
        ' that the other saves write to the same table.
        If Trim(scAgentList.SelectedItem.Text) <> "" Then
            strFields(0) = "ResourceType = 'Steering Committee'"
        End If
        If Trim(scAgentList.SelectedItem.Text) <> "" Then
            strFields(1) = "ResourceName = '" & Replace(Trim(scAgentList.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(scStandardRate.Text) <> "" Then
            If IsNumeric(scStandardRate.Text) = True Then
                ' The comma is replaced with a dot, so "75,5" becomes "OvertimeRate = 75.5",
                ' written unquoted.
                strFields(2) = "StandardRate = " & Replace(scStandardRate.Text, ",", ".")
            End If
        End If
        If Trim(scOvertimeRate.Text) <> "" Then
            If IsNumeric(scOvertimeRate.Text) = True Then
                strFields(3) = "OvertimeRate = " & Replace(scOvertimeRate.Text, ",", ".")
            End If
        End If
        ' Checking for Nothing first lets an empty status list leave slot 4 unset.
        If IsNothing(scStatus.SelectedItem) = False Then
            If Trim(scStatus.SelectedItem.Text) <> "" Then
                strFields(4) = "ResourceStatus = '" & Replace(Trim(scStatus.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If IsNothing(scBookingType.SelectedItem) = False Then
            If Trim(scBookingType.SelectedItem.Text) <> "" Then
                strFields(5) = "BookingType = '" & Replace(Trim(scBookingType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If IsNothing(scRole.SelectedItem) = False Then
            If Trim(scRole.SelectedItem.Text) <> "" Then
                strFields(6) = "Role= '" & Replace(Trim(scRole.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' The project ID comes from the session and is written unquoted.
        strFields(7) = "ProjectID=" & Session("RecordLockProjectID")

        ' A blank resource ID means EASave inserts a new row. Otherwise EAupdate changes the
        ' existing row.
        If Trim(SteeringCommitteeResourceID.Text) = "" Then
            Dim intResult As Integer
            objectHandle = CreateObject("EasyAccess.biz")
            intResult = objectHandle.EASave("ProjectResource", "ProjectResourceID", strFields, Session("LoginType"), Session("LoginID"), Session.SessionID) 'Save EasyAccess record
            objectHandle = Nothing

        Else
            Dim intResult As Integer
            Dim strID
            Dim strName As String
            strID = SteeringCommitteeResourceID.Text
            ' A non-numeric ID ends the click with no save and no message.
            If IsNumeric(strID) = False Then
                Exit Sub
            End If
            strName = Session("LoginID")
            objectHandle = CreateObject("EasyAccess.biz")
            ' The login ID is passed twice, once as the creator argument and again with the login
            ' type and session ID.
            intResult = objectHandle.EAupdate(strID, "ProjectResource", "ProjectResourceID = " & strID, strName, strFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objectHandle = Nothing
        End If

        ' This insert runs after either path, so editing a member also tries to add the agent to
        ' the group. ON CONFLICT DO NOTHING skips a conflicting row, for example an agent who is
        ' already a member.
        objectHandle = CreateObject("EasyAccess.biz")
        objectHandle.EASQL("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (" & scgid & ", '" & Replace(Trim(scAgentList.SelectedItem.Value), "'", "''") & "') ON CONFLICT DO NOTHING", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objectHandle = Nothing
        ' The lists are rebound after the save and before the form is cleared, so they show the
        ' change.
        BindData1()
        BindData2()
        BindData3()
        ' The first item is selected and its own text is blanked, which changes the list item
        ' itself.
        scAgentList.SelectedIndex = 0
        scAgentList.SelectedItem.Text = ""
        scAgentList.Enabled = True
        scStandardRate.Text = ""
        scOvertimeRate.Text = ""
        scStatus.SelectedIndex = 0
        scStatus.SelectedItem.Text = ""
        scBookingType.SelectedIndex = 0
        scBookingType.SelectedItem.Text = ""
        scRole.SelectedIndex = 0
        scRole.SelectedItem.Text = ""
        SteeringCommitteeResourceID.Text = ""
        AddSteeringCommitteeResource.Text = Application.Item(Session("Language") & " Add Member")
        ' With no member selected after the save, the remove button and its Yes/No confirmation
        ' are disabled.
        RemoveSteeringCommitteeMember.Enabled = False
        RemoveSteeringCommitteeMember.Text = Application.Item(Session("Language") & " Remove Member")
        RemoveSteeringCommitteeMemberNo.Enabled = False
        RemoveSteeringCommitteeMemberYes.Enabled = False
' Successful runs also pass through this label on their way to End Sub.
Err_Handler:
    End Sub


End Class
