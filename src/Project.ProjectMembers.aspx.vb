Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Rebuilds the AssignedTo list with the contacts that fit the chosen company, business unit,
    ''' site, organization and department.
    ''' </summary>
    Private Sub Department_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Department.SelectedIndexChanged

        ' Errors are trapped only when Tracing is "False". The Error_Renamed label at the end is
        ' empty, so a trapped error ends the handler without a message.
        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the request, so an expired session never reaches the contact
            ' lookup.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsContacts As New ADODB.Recordset
        Dim Count As Object = 0
        Dim biz As Object

        ' The selected text of each level is read once here and used in the filter below.
        Dim LastFoundBusinessUnit As String = BusinessUnit.SelectedItem.Text
        Dim LastFoundCompany As String = Company.SelectedItem.Text
        Dim LastFoundSite As String = SiteDropDown.SelectedItem.Text
        Dim LastFoundOrganization As String = Organization.SelectedItem.Text
        Dim LastFoundDepartment As String = Department.SelectedItem.Text

        AssignedTo.Items.Clear()
        ' The blank placeholder takes index 0, so the first contact added gets index 1, which
        ' matches Count after its first increment.
        AssignedTo.Items.Add(" ")
        AssignedTo.Items(0).Text = " "

        ' With no department chosen, AssignedTo keeps only the blank placeholder.
        If Not IsNothing(Department.SelectedItem) And Trim(LastFoundDepartment) <> "" Then
            Count = 0
            biz = CreateObject("EasyAccess.biz")
            ' Company must match exactly. Each of the other four levels matches either the
            ' selected name or Null. For example, a contact whose SiteName is Null appears under
            ' every site of its company.
            rsContacts = biz.EAGet("Contact", "ContactID",
                                   "CompanyName = '" + Replace(Trim(LastFoundCompany), "'", "''") + "' " +
                                   "and (BusinessUnitName = '" + Replace(LastFoundBusinessUnit, "'", "''") + "' " +
                                   "OR BusinessUnitName IS NULL )" +
                                   "and (SiteName = '" + Replace(LastFoundSite, "'", "''") + "'" +
                                   "OR SiteName IS NULL) " +
                                   "and (OrganizationName = '" + Replace(LastFoundOrganization, "'", "''") +
                                   "' OR OrganizationName IS NULL) " +
                                   "and (DepartmentName = '" + Replace(LastFoundDepartment, "'", "''") +
                                   "' OR DepartmentName IS NULL)", 9999, "ContactID Asc", Session("LoginType"),
                                   Session("LoginID"), Session.SessionID)

            If Not rsContacts.EOF Then
                rsContacts.MoveFirst()
                Do While Not rsContacts.EOF
                    ' Rows with a Null ContactID are skipped and do not advance Count, so Count
                    ' stays equal to the index of the last item added. For example, with rows A,
                    ' Null, B, A goes to index 1 and B to index 2.
                    If Not IsDBNull(rsContacts.Fields("ContactID").Value) Then
                        Count += 1
                        AssignedTo.Items.Add(rsContacts.Fields("ContactID").Value)
                        AssignedTo.Items(Count).Text = rsContacts.Fields("ContactID").Value
                    End If
                    rsContacts.MoveNext()
                Loop
            End If
            rsContacts.Close()
            biz = Nothing

        End If
        ' Focus moves to AssignedTo whether or not any contacts were found.
        SetFocus(AssignedTo)

Error_Renamed:

    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        SaveDirtyData()
        Response.Redirect("ProjectResources.aspx")
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        SaveDirtyData()
        Response.Redirect("ProjectPhases.aspx")
    End Sub
    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        SaveDirtyData()
        Response.Redirect("ProjectAttachments.aspx")

    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        SaveDirtyData()
        Response.Redirect("ProjectTracking.aspx")

    End Sub

    ''' <summary>
    ''' Creates a group from the Committee text. It then refills both group lists from every group,
    ''' selects the new group as the steering committee and restores the earlier project-player
    ''' selection.
    ''' </summary>
    Private Sub AddSteeringCommittee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSteeringCommittee.Click

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A name that is empty or only spaces stops here with a message, and nothing is saved.
        If Trim(Committee.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter a Steering Committe Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim fields(255) As Object
        Dim rsSearch As New ADODB.Recordset
        ' The player selection is kept as text because both lists are cleared below. Text is used
        ' because the item objects do not survive the refill.
        Dim projectplayergroup As Object = ProjectPlayerList.SelectedItem.Text
        Dim biz As Object = CreateObject("EasyAccess.biz")
        rsSearch = biz.EAGet("Groups", "*", "GroupName = '" + Replace(Trim(Committee.Text), "'", "''") + "'", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Any existing group with the same trimmed name blocks the save. The recordset is closed
        ' on this path too.
        If rsSearch.RecordCount > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Group Name already exists.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            rsSearch.Close()
            biz = Nothing
            Exit Sub
        End If
        rsSearch.Close()
        biz = Nothing

        ' Each entry is a "column = value" string. Only the first five of the 256 slots are
        ' filled.
        fields(0) = "GroupName = '" + Replace(Trim(Committee.Text), "'", "''") + "'"
        fields(1) = "GroupComment = ''"
        fields(2) = "GroupStatus = 'Active'"
        fields(3) = "Manager = 'NULL'"
        fields(4) = "GroupLead = 'NULL'"

        Dim NewGroupID As Long
        biz = CreateObject("EasyAccess.biz")
        ' EASave's return value is kept as the new group's ID so the refilled list can select it.
        NewGroupID = biz.EASave("Groups", "GroupID", fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing

        ' Both lists get a blank first entry and then every group, so a group made as a committee
        ' can also be picked as players.
        SteeringCommitteeList.Items.Clear()
        ProjectPlayerList.Items.Clear()
        SteeringCommitteeList.Items.Add("")
        ProjectPlayerList.Items.Add("")

        'Steering Committee & Project Players
        biz = CreateObject("EasyAccess.biz")
        rsSearch = biz.EAGet("Groups", "GroupID, GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsSearch.EOF Then
            While Not rsSearch.EOF
                SteeringCommitteeList.Items.Add(New ListItem(rsSearch.Fields("GroupName").Value, rsSearch.Fields("GroupID").Value))
                ProjectPlayerList.Items.Add(New ListItem(rsSearch.Fields("GroupName").Value, rsSearch.Fields("GroupID").Value))
                rsSearch.MoveNext()
            End While
        End If
        ' FindByValue compares against the ID as text. If no item matches, IndexOf returns -1, and
        ' setting SelectedIndex to -1 clears the selection.
        SteeringCommitteeList.SelectedIndex = SteeringCommitteeList.Items.IndexOf(SteeringCommitteeList.Items.FindByValue(NewGroupID))
        ' FindByText returns the first item with that text. Duplicate names are refused above, so
        ' at most one item matches.
        ProjectPlayerList.SelectedIndex = ProjectPlayerList.Items.IndexOf(ProjectPlayerList.Items.FindByText(projectplayergroup))

        ' The new group is the chosen committee, so its name is copied into the text box.
        Committee.Text = SteeringCommitteeList.SelectedItem.Text
        ' The recordset stays open until both lists are filled and selected.
        rsSearch.Close()
        biz = Nothing

' Reached after success as well as on a trapped error. It does nothing, so failures show no
' message.
Error_Renamed:

    End Sub

    ''' <summary>
    ''' Mirrors AddSteeringCommittee_Click with the roles swapped. The new group is selected in the
    ''' project-player list, and the steering-committee selection is restored by text.
    ''' </summary>
    Private Sub AddPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo Error_Renamed
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A blank or space-only name is refused before any database call.
        If Trim(ProjectPlayer.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must give the Project Players Group a Name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim fields(255) As Object
        Dim rsSearch As New ADODB.Recordset
        ' The committee selection is saved as text before both lists are cleared, so it can be
        ' found again after the refill.
        Dim steeringcommitteegroup As Object = SteeringCommitteeList.SelectedItem.Text
        Dim biz As Object = CreateObject("EasyAccess.biz")
        rsSearch = biz.EAGet("Groups", "*", "GroupName = '" + Replace(Trim(ProjectPlayer.Text), "'", "''") + "'", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The duplicate check uses the same trimmed name that is saved below. Any existing row
        ' with that name stops the save.
        If rsSearch.RecordCount > 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " This Group Name already exists.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            rsSearch.Close()
            biz = Nothing
            Exit Sub
        End If
        rsSearch.Close()
        biz = Nothing

        ' Each entry is a "column = value" string. Only the first five of the 256 slots are
        ' filled.
        fields(0) = "GroupName = '" + Replace(Trim(ProjectPlayer.Text), "'", "''") + "'"
        fields(1) = "GroupComment = ''"
        fields(2) = "GroupStatus = 'Active'"
        fields(3) = "Manager = 'NULL'"
        fields(4) = "GroupLead = 'NULL'"

        Dim NewGroupID As Long
        biz = CreateObject("EasyAccess.biz")
        ' The returned ID is used below to select the new group in ProjectPlayerList.
        NewGroupID = biz.EASave("Groups", "GroupID", fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        biz = Nothing

        ' Both lists are rebuilt from every group with a blank first entry, the same as after
        ' adding a committee.
        SteeringCommitteeList.Items.Clear()
        ProjectPlayerList.Items.Clear()
        SteeringCommitteeList.Items.Add("")
        ProjectPlayerList.Items.Add("")

        'Steering Committee & Project Players
        biz = CreateObject("EasyAccess.biz")
        rsSearch = biz.EAGet("Groups", "GroupID, GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not rsSearch.EOF Then
            While Not rsSearch.EOF
                ProjectPlayerList.Items.Add(New ListItem(rsSearch.Fields("GroupName").Value, rsSearch.Fields("GroupID").Value))
                SteeringCommitteeList.Items.Add(New ListItem(rsSearch.Fields("GroupName").Value, rsSearch.Fields("GroupID").Value))
                rsSearch.MoveNext()
            End While
        End If
        ' If the earlier committee text is no longer found, IndexOf gives -1 and the committee
        ' selection is cleared.
        SteeringCommitteeList.SelectedIndex = SteeringCommitteeList.Items.IndexOf(SteeringCommitteeList.Items.FindByText(steeringcommitteegroup))
        ProjectPlayerList.SelectedIndex = ProjectPlayerList.Items.IndexOf(ProjectPlayerList.Items.FindByValue(NewGroupID))

        ' The name box is cleared here, while AddSteeringCommittee_Click copies the new name into
        ' its box.
        ProjectPlayer.Text = ""
        rsSearch.Close()
        biz = Nothing

' An empty label: a trapped error ends the handler without telling the user.
Error_Renamed:

    End Sub

End Class
