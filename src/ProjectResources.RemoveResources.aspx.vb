Option Strict Off

Imports System.Web.UI

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

    Private Sub RemoveProjectPlayerYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveProjectPlayerYes.Click

        ' When Session("Tracing") is "False", any runtime error below, including the abort raised
        ' by the final redirect, jumps to ErrorHandler. With any other value, errors propagate to
        ' ASP.NET.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim o As Object
        Dim t As Object = CreateObject("EasyAccess.biz")

        ' Val reads only the leading number, so "12abc" gives 12 and an empty box gives 0. The
        ' delete then targets ProjectResourceID = 0.
        o = t.EADelete("ProjectResource", "ProjectResourceID = " & CLng(Val(ProjectPlayerResourceID.Text)), Session("LoginType"), Session("LoginID"), Session.SessionID)
        t = Nothing

        ' REMOVE THE PROJECT PLAYER                    

        Dim oo As Object
        Dim tt As Object = CreateObject("EasyAccess.biz")

        ' The membership row is found by the group ID held in session and the agent text still
        ' selected in ppAgentList. That is why this delete runs before the list is reset below.
        ' Single quotes are doubled for the SQL literal, so a'b becomes a''b.
        oo = tt.EADelete("GroupMembers", "GroupID = " & Session("RecordLockProjectPlayersID") & " And AgentID = '" & Replace(ppAgentList.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        tt = Nothing

        ' Returns the two-step confirmation to its idle state: the main button is enabled with its
        ' localized caption, and Yes and No are disabled until the next click.
        RemoveProjectPlayer.Text = Application.Item(Session("Language") & " Remove Player")
        RemoveProjectPlayer.Enabled = True
        RemoveProjectPlayerNo.Enabled = False
        RemoveProjectPlayerYes.Enabled = False

        ' Each selector goes back to its first entry with that entry's text blanked, and the rate
        ' and ID boxes are emptied, so the form shows no resource.
        ppAgentList.Enabled = True
        ppAgentList.SelectedIndex = 0
        ppAgentList.SelectedItem.Text = ""
        ppStandardRate.Text = ""
        ppOvertimeRate.Text = ""
        ppStatus.SelectedIndex = 0
        ppStatus.SelectedItem.Text = ""
        ppBookingType.SelectedIndex = 0
        ppBookingType.SelectedItem.Text = ""
        ppRole.SelectedIndex = 0
        ppRole.SelectedItem.Text = ""
        ProjectPlayerResourceID.Text = ""

        ' Dropping the page index, highlight and record lock means the reload after the redirect
        ' does not try to reselect the deleted row.
        Session.Remove("ProjectResourcesPageProjectPlayersIndex")
        Session.Remove("HighlightedProjectPlayersAgentID")
        Session.Remove("RecordLockProjectPlayersResourceID")

        ' The list is rebuilt with a blank first entry, then every agent not already in the group,
        ' so the agent just removed becomes selectable again.
        ppAgentList.Items.Clear()
        ppAgentList.Items.Add("")

        Dim ADOAgents As New ADODB.Recordset
        Dim Conn As Object
        Conn = CreateObject("EasyAccess.biz")

        ' At most 9999 agents are fetched, sorted ascending, and anyone still in GroupMembers for
        ' this group is excluded.
        ADOAgents = Conn.EAGet("Agents", "AgentID", "AgentID Not in (Select AgentID from GroupMembers where GroupID = " & Session("RecordLockProjectPlayersID") & ")", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not ADOAgents.EOF Then
            ADOAgents.MoveFirst()
            While Not ADOAgents.EOF
                ' Rows with a null AgentID are skipped. Each item uses AgentID as both its text
                ' and its value.
                If Not IsDBNull(ADOAgents.Fields("AgentID").Value) Then
                    ppAgentList.Items.Add(New System.Web.UI.WebControls.ListItem(ADOAgents.Fields("AgentID").Value, ADOAgents.Fields("AgentID").Value))
                End If
                ADOAgents.MoveNext()
            End While
        End If
        ADOAgents.Close()
        Conn = Nothing

        ' These keys hold form values saved across page loads. Removing them keeps the reload from
        ' refilling the form with the removed player's data.
        Session.Remove("ProjectppAgentList")
        Session.Remove("ProjectppStandardRate")
        Session.Remove("ProjectppOvertimeRate")
        Session.Remove("ProjectppStatus")
        Session.Remove("ProjectppBookingType")
        Session.Remove("ProjectppRole")

        ' Redirect ends the response by throwing ThreadAbortException. When tracing is off, that
        ' exception lands in ErrorHandler, so the handler has to filter it out.
        Response.Redirect("ProjectResources.aspx")

ErrorHandler:
        ' The error text is written into a client-side VBScript MsgBox. Quotes are doubled and
        ' CR/LF become spaces so the text stays one string literal; for example, say "x" becomes
        ' say ""x"".
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' First click of the two-step removal: the button turns into a localized "Are you sure?"
    ''' prompt and disables itself, and Yes and No become active.
    ''' </summary>
    Private Sub RemoveSteeringCommitteeMember_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveSteeringCommitteeMember.Click

        RemoveSteeringCommitteeMember.Text = Application.Item(Session("Language") & " Are you sure?")
        RemoveSteeringCommitteeMember.Enabled = False
        RemoveSteeringCommitteeMemberNo.Enabled = True
        RemoveSteeringCommitteeMemberYes.Enabled = True

    End Sub


    ''' <summary>
    ''' Cancelling restores the button's caption and state and disables Yes and No without touching
    ''' any data.
    ''' </summary>
    Private Sub RemoveSteeringCommitteeMemberNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveSteeringCommitteeMemberNo.Click

        RemoveSteeringCommitteeMember.Text = Application.Item(Session("Language") & " Remove Member")
        RemoveSteeringCommitteeMember.Enabled = True
        RemoveSteeringCommitteeMemberNo.Enabled = False
        RemoveSteeringCommitteeMemberYes.Enabled = False

    End Sub

    ''' <summary>
    ''' Follows the same delete, reset and redirect steps as player removal, using the sc controls
    ''' and the steering committee group ID. The agent list is not rebuilt here.
    ''' </summary>
    Private Sub RemoveSteeringCommitteeMemberYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveSteeringCommitteeMemberYes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim o As Object
        Dim t As Object = CreateObject("EasyAccess.biz")

        ' An empty or non-numeric ID box gives Val 0, so the filter becomes ProjectResourceID = 0.
        o = t.EADelete("ProjectResource", "ProjectResourceID = " & CLng(Val(SteeringCommitteeResourceID.Text)), Session("LoginType"), Session("LoginID"), Session.SessionID)
        t = Nothing

        ' REMOVE THE STEERING COMMITTEE MEMBER                

        Dim oo As Object
        Dim tt As Object = CreateObject("EasyAccess.biz")

        ' The agent text is read from scAgentList before the reset below clears it. Its quotes are
        ' doubled for the SQL literal.
        oo = tt.EADelete("GroupMembers", "GroupID = " & Session("RecordLockSteeringCommitteeID") & " And AgentID = '" & Replace(scAgentList.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        tt = Nothing

        RemoveSteeringCommitteeMember.Text = Application.Item(Session("Language") & " Remove Member")
        RemoveSteeringCommitteeMember.Enabled = True
        RemoveSteeringCommitteeMemberNo.Enabled = False
        RemoveSteeringCommitteeMemberYes.Enabled = False

        scAgentList.Enabled = True
        scAgentList.SelectedIndex = 0
        scAgentList.SelectedItem.Text = ""
        scStandardRate.Text = ""
        scOvertimeRate.Text = ""
        scStatus.SelectedIndex = 0
        scStatus.SelectedItem.Text = ""
        scBookingType.SelectedIndex = 0
        scBookingType.SelectedItem.Text = ""
        scRole.SelectedIndex = 0
        scRole.SelectedItem.Text = ""
        SteeringCommitteeResourceID.Text = ""

        Session.Remove("ProjectResourcesPageSteeringCommitteeIndex")
        Session.Remove("HighlightedSteeringCommitteeAgentID")
        Session.Remove("RecordLockSteeringCommitteeResourceID")

        ' Clearing the saved steering committee form values keeps the reload from restoring the
        ' removed member's fields.
        Session.Remove("ProjectscAgentList")
        Session.Remove("ProjectscStandardRate")
        Session.Remove("ProjectscStatus")
        Session.Remove("ProjectscOvertimeRate")
        Session.Remove("ProjectscBookingType")
        Session.Remove("ProjectscRole")

        Response.Redirect("ProjectResources.aspx")

ErrorHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    Private Sub RemoveAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAsset.Click

        RemoveAsset.Text = Application.Item(Session("Language") & " Are you sure?")
        RemoveAsset.Enabled = False
        RemoveAssetNo.Enabled = True
        RemoveAssetYes.Enabled = True

    End Sub

    ''' <summary>
    ''' Asset removal deletes only the ProjectResource row. No GroupMembers row is touched, because
    ''' assets are not agents in a group.
    ''' </summary>
    Private Sub RemoveAssetYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAssetYes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim o As Object
        Dim bizObject As Object = CreateObject("EasyAccess.biz")

        o = bizObject.EADelete("ProjectResource", "ProjectResourceID = " & CLng(Val(AssetResourceID.Text)), Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        aAsset.SelectedIndex = 0
        aAsset.SelectedItem.Text = ""
        aStandardRate.Text = ""
        aOvertimeRate.Text = ""
        AssetStatus.SelectedIndex = 0
        AssetStatus.SelectedItem.Text = ""
        aActualCost.Text = ""
        aProjectedCost.Text = ""

        AssetResourceID.Text = ""

        ' Both the Add and Remove captions are reset, leaving the asset form in its "no selection"
        ' state.
        AddAsset.Text = Application.Item(Session("Language") & " Add Asset")
        RemoveAsset.Text = Application.Item(Session("Language") & " Remove Asset")

        RemoveAssetNo.Enabled = False
        RemoveAssetYes.Enabled = False
        aAsset.Enabled = True

        ' The record lock, page index and highlight are removed, so the reload shows no asset
        ' selected.
        Session.Remove("RecordLockProjectResourceAssetID")
        Session.Remove("ProjectResourcesPageAssetIndex")
        Session.Remove("HighlightedProjectResourceAssetID")

        Session.Remove("ProjectaAsset")
        Session.Remove("ProjectaStanrdardRate")
        Session.Remove("ProjectaOvertimeRate")
        Session.Remove("ProjectassetStatus")
        Session.Remove("ProjectaProjectedCost")
        Session.Remove("ProjectaActualCost")

        Response.Redirect("ProjectResources.aspx")

ErrorHandler:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub


    Private Sub RemoveAssetNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAssetNo.Click

        RemoveAsset.Text = Application.Item(Session("Language") & " Remove Asset")
        RemoveAsset.Enabled = True
        RemoveAssetNo.Enabled = False
        RemoveAssetYes.Enabled = False

    End Sub


    Private Sub Worklog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Worklog.Click

        ' SaveDirtyData must run before Redirect, because Redirect ends the response and nothing
        ' after it executes.
        SaveDirtyData()

        Response.Redirect("ProjectWorklog.aspx")

    End Sub


    Private Sub ProjectConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click

        SaveDirtyData()

        Response.Redirect("ProjectConsole.aspx")

    End Sub

    Private Sub Dependencies_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dependencies.Click

        SaveDirtyData()

        Response.Redirect("ProjectDependencies.aspx")

    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one calls no SaveDirtyData before redirecting.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

End Class
