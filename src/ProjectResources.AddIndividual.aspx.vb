#If Not DoNotCompile Then
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Math
Imports System
Imports System.Web
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports System.Convert
Imports ADODB

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region

#Region " Individuals "

    Private Sub AddIndividual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddIndividual.Click

        ' With tracing off, any runtime error jumps to NoTrace at the end of the sub. The click
        ' then stops at that point with no message, and a save may or may not already have run.
        If Session("Tracing") = "False" Then On Error GoTo NoTrace

        Dim BizObject As New bizClass

        ' Permissions are checked before the login and field checks. The login ID has its quotes
        ' doubled before it is passed, and a user without Modify rights on Project gets only the
        ' localized message box.
        If Not BizObject.CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Modify", "Project") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            BizObject = Nothing
            Exit Sub
        End If

        BizObject = Nothing

        Dim ObjectID
        Dim myObject
        Dim RecordID
        Dim myResult As ADODB.Recordset
        Dim CreatedBy As String
        Dim returnValue As Integer

        ' The redirect ends the request, so an expired session never reaches the validation or the
        ' save.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Only the agent is mandatory. Each rate is validated only when it is non-blank, so blank
        ' rates pass and are simply left out of the saved fields.
        If Trim(ppAgentList.SelectedItem.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Agent.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(ppStandardRate.Text) <> "" AndAlso Not IsNumeric(ppStandardRate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Standard Rate as a Number, example 50.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(ppOvertimeRate.Text) <> "" AndAlso Not IsNumeric(ppOvertimeRate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Overtime Rate as a Number, example 50.00.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        'create array

        Dim myFields(255)
        myResult = New ADODB.Recordset

        ' ObjectID is set only when this session key exists. It is used as the GroupID in the
        ' GroupMembers insert below.
        If Not IsNothing(Session("RecordLockProjectPlayersID")) Then
            ObjectID = Session("RecordLockProjectPlayersID")
        End If

        ' Validation above guarantees non-blank agent text, so slots 0 and 1 are filled on every
        ' save that gets here. Slots that stay unset remain empty, and the whole array is handed
        ' to EASave or EAupdate.
        If Trim(ppAgentList.SelectedItem.Text) <> "" Then
            myFields(0) = "ResourceType = 'Project Player'"
        End If
        If Trim(ppAgentList.SelectedItem.Text) <> "" Then
            myFields(1) = "ResourceName = '" & Replace(Trim(ppAgentList.SelectedItem.Value), "'", "''") & "'"
        End If

        ' Rates go in unquoted, with a comma swapped for a dot. For example, "62,5" becomes
        ' "StandardRate = 62.5".
        If Trim(ppStandardRate.Text) <> "" AndAlso IsNumeric(ppStandardRate.Text) Then
            myFields(2) = "StandardRate = " & Replace(ppStandardRate.Text, ",", ".")
        End If
        If Trim(ppOvertimeRate.Text) <> "" AndAlso IsNumeric(ppOvertimeRate.Text) Then
            myFields(3) = "OvertimeRate = " & Replace(ppOvertimeRate.Text, ",", ".")
        End If

        ' The Nothing test comes first so that an empty list leaves slot 4 unset instead of
        ' failing. The stored value is the item's Value with quotes doubled, so O'Neil is written
        ' as 'O''Neil'.
        If Not IsNothing(ppStatus.SelectedItem) AndAlso Trim(ppStatus.SelectedItem.Text) <> "" Then
            myFields(4) = "ResourceStatus = '" & Replace(Trim(ppStatus.SelectedItem.Value), "'", "''") & "'"
        End If
        If Not IsNothing(ppBookingType.SelectedItem) AndAlso Trim(ppBookingType.SelectedItem.Text) <> "" Then
            myFields(5) = "BookingType = '" & Replace(Trim(ppBookingType.SelectedItem.Value), "'", "''") & "'"
        End If
        If Not IsNothing(ppRole.SelectedItem) AndAlso Trim(ppRole.SelectedItem.Text) <> "" Then
            myFields(6) = "Role= '" & Replace(Trim(ppRole.SelectedItem.Value), "'", "''") & "'"
        End If
        ' The row belongs to the project held in Session("RecordLockProjectID"), written unquoted.
        myFields(7) = "ProjectID=" & Session("RecordLockProjectID")

        '///Check if Inserting///
        If Trim(ProjectPlayerResourceID.Text) = "" Then

            'it's a new ProjectResource

            myObject = CreateObject("EasyAccess.biz")
            ' A blank ProjectPlayerResourceID means a new row, whose key column is
            ' ProjectResourceID.
            returnValue = myObject.EASave("ProjectResource", "ProjectResourceID",
                                        myFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myObject = Nothing

            'Add Record to GroupMembers to increment the count when adding new players
            myObject = CreateObject("EasyAccess.biz")
            ' The GroupMembers row is added only on this insert path, not on updates. ON CONFLICT
            ' DO NOTHING skips a row that conflicts instead of raising an error, for example an
            ' agent who is already in the group.
            myObject.EASQL("INSERT INTO GroupMembers (GroupID, AgentID) VALUES (" & ObjectID & ", '" & Replace(Trim(ppAgentList.SelectedItem.Value), "'", "''") & "') ON CONFLICT DO NOTHING", Session("LoginType"), Session("LoginID"), Session.SessionID)
            myObject = Nothing

        Else

            'update ProjectResource

            If Not IsNumeric(ProjectPlayerResourceID.Text) Then
                ' Reached when the ID text is not numeric, for example "abc". The click ends with
                ' nothing saved and no message.
                Exit Sub
            End If

            ' The same ID text is passed as the record ID and is placed unquoted in the filter,
            ' for example "ProjectResourceID = 12".
            RecordID = ProjectPlayerResourceID.Text
            CreatedBy = Session("LoginID")
            myObject = CreateObject("EasyAccess.biz")

            returnValue = myObject.EAupdate(RecordID, "ProjectResource", "ProjectResourceID = " & RecordID, CreatedBy, myFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            myObject = Nothing

        End If

        ' The lists are rebound after the save so they show it before the form is reset.
        BindData1()
        BindData2()
        BindData3()

        ' Index 0 is selected and then its item's own text is blanked, and that blank text stays
        ' on the item afterwards.
        ppAgentList.SelectedIndex = 0
        ppAgentList.SelectedItem.Text = ""
        ppAgentList.Enabled = True
        ppStandardRate.Text = ""
        ppOvertimeRate.Text = ""
        ppStatus.SelectedIndex = 0
        ppStatus.SelectedItem.Text = ""
        ppBookingType.SelectedIndex = 0
        ppBookingType.SelectedItem.Text = ""
        ppRole.SelectedIndex = 0
        ppRole.SelectedItem.Text = ""
        AddIndividual.Text = Application.Item(Session("Language") & " Add Player")
        ProjectPlayerResourceID.Text = ""
        ' After a save no individual is selected, so the remove button and its Yes/No confirmation
        ' are all disabled.
        RemoveProjectPlayer.Enabled = False
        RemoveProjectPlayer.Text = Application.Item(Session("Language") & " Remove Player")
        RemoveProjectPlayerNo.Enabled = False
        RemoveProjectPlayerYes.Enabled = False

' Normal flow also falls through to this label, which ends the sub.
NoTrace:
    End Sub

#End Region

End Class
#End If
