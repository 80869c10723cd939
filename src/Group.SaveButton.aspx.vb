' Handles the group form's save button: it checks the form, asks the business component whether
' the group name is already taken, and collects "column = value" fragments in the SQL array. It
' then inserts a new Groups row or updates the existing one. The hidden dbid field holds the group
' id. When it is empty the handler inserts and then grants a default set of permissions; otherwise
' it updates. Afterwards it reloads the permission and member lists and redirects to Groups.aspx.
' ToVbsStringText makes user text safe to embed in the client-side VBScript message boxes that
' report problems.
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class Group
    Inherits System.Web.UI.Page


    Private Sub SaveGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveGroup.Click

        ' Error trapping is turned on only when the session value Tracing is exactly "False". In
        ' that case any runtime error jumps to L0 and the handler ends without a message;
        ' otherwise errors surface normally.
        If Session("Tracing") = "False" Then On Error GoTo L0
        If (Session("LoggedIn") Is Nothing) Then
            ' Redirect ends the request, so a visitor with no LoggedIn session value never reaches
            ' the save logic.
            Response.Redirect("Login.aspx")
        End If

        Dim rs As New ADODB.Recordset
        ' Has 256 slots, of which indexes 0 to 8 are filled below. The whole array goes to EASave
        ' or EAUpdate, and slots that are never set stay Nothing.
        Dim SQL(255)
        Dim GroupID
        Dim GroupNameValue
        Dim Rec
        Dim Save

        If GroupName.Text = "" Then
            ' Problems are reported by writing a VBScript MsgBox script into the ErrorMessage
            ' control. The box title comes from Session("MsgBoxTitle").
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter a Group Name "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Trim(GroupStatus.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please choose a Group Status. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        GroupID = dbid.Text
        GroupNameValue = GroupName.Text

        ' An empty dbid means the group has not been saved yet, so the name check passes 0 as the
        ' id.
        If GroupID = "" Or IsNothing(GroupID) Then

            GroupNameValue = GroupName.Text
            Save = CreateObject("EasyAccess.biz")

            Rec = Save.checkGroupExists(GroupNameValue, 0, Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (Rec) Then
                ' The user's name goes through ToVbsStringText so that a quote in it cannot end
                ' the VBScript string early. For example, "A&B" becomes A" & ChrW(38) & "B inside
                ' the literal.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""There is already a Group name of " & ToVbsStringText(GroupName.Text) & ". Please specify a unique Group Name. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Save = Nothing
                Exit Sub
            End If
        End If
        ' When dbid holds an id, the name check runs again with that id passed instead of 0.
        If GroupID <> "" Or IsNothing(GroupID) Then
            Save = CreateObject("EasyAccess.biz")
            Rec = Save.CheckGroupExists(GroupNameValue, GroupID, Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (Rec) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""There is already a Group Name of " & ToVbsStringText(GroupName.Text) & ". Please specify a unique Group Name.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Save = Nothing
                Exit Sub
            End If
        End If


        If Not IsNothing(GroupName.Text) And Not (Trim(GroupName.Text) = "") Then
            ' Single quotes are doubled so that the value stays inside its SQL string literal;
            ' O'Neil becomes 'O''Neil'. A blank or whitespace-only value is stored as an empty
            ' string.
            SQL(0) = "GroupName = '" & Replace(GroupName.Text, "'", "''") & "'"
        Else
            SQL(0) = "GroupName = ''"
        End If

        If Not IsNothing(GroupComments.Text) And Not (Trim(GroupComments.Text) = "") Then
            SQL(1) = "GroupComment = '" & Replace(GroupComments.Text, "'", "''") & "'"
        Else
            SQL(1) = "GroupComment = ''"
        End If


        ' The earlier status check already reads SelectedItem.Text. That means this condition
        ' normally holds by now, and SQL(2) is set.
        If Not IsNothing(GroupStatus.SelectedItem) Then
            SQL(2) = "GroupStatus = '" & Replace(GroupStatus.SelectedItem.Text, "'", "''") & "'"
        End If

        If Not IsNothing(GroupManager.SelectedItem) AndAlso Not (Trim(GroupManager.SelectedItem.Text) = "") Then
            SQL(3) = "Manager = '" & Replace(GroupManager.SelectedItem.Text, "'", "''") & "'"
        Else
            SQL(3) = "Manager = ''"
        End If
        If Not IsNothing(GroupLead.SelectedItem) AndAlso Not (Trim(GroupLead.SelectedItem.Text) = "") Then
            SQL(4) = "GroupLead = '" & Replace(GroupLead.SelectedItem.Text, "'", "''") & "'"
        Else
            SQL(4) = "GroupLead = ''"
        End If
        ' The session LoginID is recorded as the modifier on both insert and update.
        SQL(5) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        If Not Trim(CStr(System.DateTime.Now)).Length = 0 And IsDate(System.DateTime.Now) Then

            Dim strDate = ""
            Dim dtNow As Date = System.DateTime.Now
            ' Each part of the timestamp is converted with CStr without zero padding, so minute 7
            ' appears as "7", not "07". The string is year-month-day followed by
            ' hour:minute:second.
            strDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & _
            CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & _
            CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

            SQL(6) = "LastModifiedDate = '" & Trim(strDate) & "'"
        Else
            SQL(6) = "LastModifiedDate = NULL"
        End If

        Save = CreateObject("EasyAccess.biz")

        ' Inserts add two fragments that updates never send: SQL(7) for the submitter and SQL(8)
        ' for the creation time.
        If Trim(dbid.Text) = "" Then

            SQL(7) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Dim strDate = ""
            Dim dtNow As Date = System.DateTime.Now
            strDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & _
            CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & _
            CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))

            SQL(8) = "CreateDate = '" & Trim(strDate) & "'"


            ' The value EASave returns is written to dbid. It then serves as the group id for
            ' every permission grant below and for the list lookups after the save.
            dbid.Text = Save.EASave("Groups", "GroupID", SQL, Session("LoginType"), Session("LoginID"), Session.SessionID)

            Save = Nothing


            ' Has four slots, but only indexes 0 to 2 are used: the group id, the permission type
            ' and the module. The array is reused for each grant, and every call overwrites all
            ' three.
            Dim strVal(3)

            ' A new group gets Read, Modify and Create on eight modules: Incident, Change, Asset,
            ' SLA, Project, Contact, Requisition and Whiteboard. That makes 24 saveGroupPermission
            ' calls, each on a freshly created component instance.
            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Incident"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Incident"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Incident"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Change"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Change"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Change"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Asset"

            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Asset"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Asset"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "SLA"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "SLA"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "SLA"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Project"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Project"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Project"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing

            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Contact"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Contact"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Contact"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Requisition"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Requisition"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Requisition"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Read"
            strVal(2) = "Whiteboard"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Modify"
            strVal(2) = "Whiteboard"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


            strVal(0) = dbid.Text
            strVal(1) = "Create"
            strVal(2) = "Whiteboard"


            Save = CreateObject("EasyAccess.biz")
            Save.saveGroupPermission(strVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Save = Nothing


        Else


            ' The condition is built with Val, so a dbid of "42" produces "GroupID = 42". Whatever
            ' EAUpdate returns replaces the value in dbid.
            dbid.Text = Save.EAUpdate(GroupID, "Groups", "GroupID = " & Val(GroupID), Session("LoginID"), SQL, Session("LoginType"), Session("LoginID"), Session.SessionID)

            Save = Nothing

        End If

        ' Removing the key before adding it means the session's RecordLockGroupName always ends up
        ' holding the name just saved.
        Session.Remove("RecordLockGroupName")
        Session.Add("RecordLockGroupName", GroupName.Text)
        ' These group editing controls are switched on once the group has a saved row.
        GroupPermissions.Enabled = True
        GroupPermissionsLabel.Enabled = True
        GroupMembers.Enabled = True
        GroupMembersLabel.Enabled = True
        SelectAgent.Enabled = True
        SelectAgentLabel.Enabled = True
        SelectModule.Enabled = True
        SelectModuleLabel.Enabled = True
        SelectPermission.Enabled = True
        AddPermissiontoGroup.Enabled = True
        DeletePermissionfromGroup.Enabled = True
        AddAgenttoGroup.Enabled = True
        DeleteAgentFromGroup.Enabled = True
        GroupManager.Enabled = True
        GroupManagerLabel.Enabled = True
        GroupLead.Enabled = True
        GroupLeadLabel.Enabled = True
        GroupPermissions.ClearSelection()

        ' The id is re-read from dbid because EASave or EAUpdate may have just replaced it.
        GroupID = dbid.Text

        ' The list is loaded only while it is empty. A single blank item goes in first, so the
        ' list is never empty after loading, even when the recordset returns no rows.
        If GroupPermissions.Items.Count < 1 Then
            GroupPermissions.Items.Add(" ")

            Save = CreateObject("EasyAccess.biz")
            rs = Save.getGroupPermissions(GroupID, Session("LoginType"), Session("LoginID"), Session.SessionID)


            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    ' Each entry reads as permission type, then module, for example "Read -
                    ' Incident".
                    GroupPermissions.Items.Add(New ListItem((rs.Fields("PermissionType").Value & " - " & rs.Fields("EAModule").Value)))
                    rs.MoveNext()
                Loop
            End If
            ' The recordset is closed whether or not it returned any rows.
            rs.Close()
            Save = Nothing
        End If

        GroupMembers.ClearSelection()

        ' Members follow the same pattern as permissions: a blank first item, then one entry per
        ' AgentID row, loaded only while the list is empty.
        If GroupMembers.Items.Count < 1 Then
            GroupMembers.Items.Add(" ")
            Save = CreateObject("EasyAccess.biz")
            rs = Save.getGroupMembers(GroupID, Session("LoginType"), Session("LoginID"), Session.SessionID)


            If Not rs.EOF Then
                rs.MoveFirst()
                Do While Not rs.EOF
                    GroupMembers.Items.Add(New ListItem(rs.Fields("AgentID").Value))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Save = Nothing
        End If

        BindData()
        SaveGroup.Text = "Modify Group"

        ' The redirect ends this request, so the control changes above never render on this page.
        Response.Redirect("Groups.aspx")


        ' Exit Sub keeps a successful run from falling into the error label.
        Exit Sub
' This is the target of the error jump set up at the start; reaching it simply ends the handler.
L0:

    End Sub

    ''' <summary>
    ''' Keeps letters, digits and spaces as they are. Any other character becomes a closing quote,
    ''' an &amp; ChrW(code) &amp; concatenation and a reopening quote, so the result can sit inside
    ''' a VBScript string literal. For example, an apostrophe becomes " &amp; ChrW(39) &amp; ".
    ''' Nothing yields an empty string.
    ''' </summary>
    Private Shared Function ToVbsStringText(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        If value Is Nothing Then Return ""
        For Each ch As Char In value
            If Char.IsLetterOrDigit(ch) OrElse ch = " "c Then
                sb.Append(ch)
            Else
                sb.Append(""" & ChrW(" & AscW(ch).ToString() & ") & """)
            End If
        Next
        Return sb.ToString()
    End Function


End Class
