' Copies the project form's field values into session state under keys that start with "Project",
' resets the form and its record-lock key, and asks a bizClass instance to clear stored project
' dirty data. SaveDirtyData reads the record-lock key, and ClearButton_Click removes it, so a save
' made after a clear no longer restores the old project ID. Each method installs On Error GoTo
' PROC_ERR only when Session("Tracing") is "False". When the handler is installed, any failure
' jumps to the label at the end of the method and the remaining steps are skipped without any
' report.
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' When Tracing holds any value other than "False", including no value at all, no handler
        ' is installed and errors reach ASP.NET unhandled.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        If Session("LoggedIn") Is Nothing Then
            ' The session is checked before anything is cleared, so an expired session does not
            ' reset the form.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ClearProject()

        ' SaveDirtyData copies this key into ProjectID whenever it exists, so removing it stops
        ' the cleared form from saving back to the previously locked project.
        Session.Remove("RecordLockProjectID")
        ' The caption is looked up in application state under the session language plus " Save";
        ' for example, language "X" reads the key "X Save".
        Save.Text = Application(Session("Language") & " Save")


' The label is reached both by normal fall-through and after an error, and does nothing further in
' either case.
PROC_ERR:
    End Sub

    ''' <summary>
    ''' A field is written only when its text is non-blank after Trim, so a blank field keeps
    ''' whatever earlier value is in session rather than erasing it. Each Remove followed by Add
    ''' replaces any earlier value under the same key.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' ProjectID is set from the lock key only when that key exists; otherwise the existing
        ' ProjectID stays as it is.
        If Not IsNothing(Session("RecordLockProjectID")) Then
            Session.Remove("ProjectID")
            Session.Add("ProjectID", Session("RecordLockProjectID"))
        End If

        ' Trim is used only for the test, and the stored value is the raw text. A DBID of "  " is
        ' skipped, while " 42 " is stored as " 42 " with its spaces.
        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("ProjectDBID")
            Session.Add("ProjectDBID", DBID.Text)
        End If

        If Trim(Name.Text).Length <> 0 Then
            Session.Remove("ProjectName")
            Session.Add("ProjectName", Name.Text)
        End If

        ' A list with no selected item is skipped like a blank field, and the saves after it
        ' still run.
        If Not IsNothing(Status.SelectedItem) AndAlso Trim(Status.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectStatus")
            Session.Add("ProjectStatus", Status.SelectedItem.Text)
        End If


        If Not IsNothing(Priority.SelectedItem) AndAlso Trim(Priority.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectPriority")
            Session.Add("ProjectPriority", Priority.SelectedItem.Text)
        End If

        If Trim(Location.Text).Length <> 0 Then
            Session.Remove("ProjectLocation")
            Session.Add("ProjectLocation", Location.Text)
        End If


        If Not IsNothing(Impact.SelectedItem) AndAlso Trim(Impact.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectImpact")
            Session.Add("ProjectImpact", Impact.SelectedItem.Text)
        End If

        If Not IsNothing(SLA.SelectedItem) AndAlso Trim(SLA.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectSLA")
            Session.Add("ProjectSLA", SLA.SelectedItem.Text)
        End If

        If Not IsNothing(ProjectType.SelectedItem) AndAlso Trim(ProjectType.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectType")
            Session.Add("ProjectType", ProjectType.SelectedItem.Text)
        End If


        If Trim(Comment.Text).Length <> 0 Then
            Session.Remove("ProjectComment")
            Session.Add("ProjectComment", Comment.Text)
        End If

        If Not IsNothing(Owner.SelectedItem) AndAlso Trim(Owner.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectOwner")
            Session.Add("ProjectOwner", Owner.SelectedItem.Text)
        End If


        If Not IsNothing(Manager.SelectedItem) AndAlso Trim(Manager.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectManager")
            Session.Add("ProjectManager", Manager.SelectedItem.Text)
        End If

        If Not IsNothing(SteeringCommitteeList.SelectedItem) AndAlso Trim(SteeringCommitteeList.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectSteeringCommitteeList")
            Session.Add("ProjectSteeringCommitteeList", SteeringCommitteeList.SelectedItem.Text)
        End If

        If Not IsNothing(ProjectPlayerList.SelectedItem) AndAlso Trim(ProjectPlayerList.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectProjectPlayerList")
            Session.Add("ProjectProjectPlayerList", ProjectPlayerList.SelectedItem.Text)
        End If

        If Trim(Committee.Text).Length <> 0 Then
            Session.Remove("ProjectCommittee")
            Session.Add("ProjectCommittee", Committee.Text)
        End If


        If Trim(ProjectPlayer.Text).Length <> 0 Then
            Session.Remove("ProjectProjectPlayer")
            Session.Add("ProjectProjectPlayer", ProjectPlayer.Text)
        End If


        If Trim(ProposedStart.Text).Length <> 0 Then
            Session.Remove("ProjectProposedStart")
            Session.Add("ProjectProposedStart", ProposedStart.Text)
        End If

        If Trim(ActualStart.Text).Length <> 0 Then
            Session.Remove("ProjectActualStart")
            Session.Add("ProjectActualStart", ActualStart.Text)
        End If

        If Trim(ProposedEnd.Text).Length <> 0 Then
            Session.Remove("ProjectProposedEnd")
            Session.Add("ProjectProposedEnd", ProposedEnd.Text)
        End If

        If Trim(ActualEnd.Text).Length <> 0 Then
            Session.Remove("ProjectActualEnd")
            Session.Add("ProjectActualEnd", ActualEnd.Text)
        End If

        If Trim(Deadline.Text).Length <> 0 Then
            Session.Remove("ProjectDeadline")
            Session.Add("ProjectDeadline", Deadline.Text)
        End If


        If Trim(AuditDate.Text).Length <> 0 Then
            Session.Remove("ProjectAuditDate")
            Session.Add("ProjectAuditDate", AuditDate.Text)
        End If


        ' From here through Department, the only check is that an item is selected. An item whose
        ' text is blank still overwrites the session value with that blank text, unlike the lists
        ' above.
        If Not IsNothing(Company.SelectedItem) Then
            Session.Remove("ProjectCompany")
            Session.Add("ProjectCompany", Company.SelectedItem.Text)
        End If

        If Not IsNothing(BusinessUnit.SelectedItem) Then
            Session.Remove("ProjectBusinessUnit")
            Session.Add("ProjectBusinessUnit", BusinessUnit.SelectedItem.Text)
        End If

        If Not IsNothing(SiteDropDown.SelectedItem) Then
            Session.Remove("ProjectSite")
            Session.Add("ProjectSite", SiteDropDown.SelectedItem.Text)
        End If

        If Not IsNothing(Organization.SelectedItem) Then
            Session.Remove("ProjectOrganization")
            Session.Add("ProjectOrganization", Organization.SelectedItem.Text)
        End If

        If Not IsNothing(Department.SelectedItem) Then
            Session.Remove("ProjectDepartment")
            Session.Add("ProjectDepartment", Department.SelectedItem.Text)
        End If

        ' AssignedTo goes back to the blank-text check used by the earlier lists.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso Trim(AssignedTo.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectAssignedTo")
            Session.Add("ProjectAssignedTo", AssignedTo.SelectedItem.Text)
        End If

        ' Tier1 is read from its Text property, while Tier2 through Tier4 are read from their
        ' selected items.
        If Trim(Tier1.Text).Length <> 0 Then
            Session.Remove("ProjectTier1")
            Session.Add("ProjectTier1", Tier1.Text)
        End If


        If Not IsNothing(Tier2.SelectedItem) AndAlso Trim(Tier2.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectTier2")
            Session.Add("ProjectTier2", Tier2.SelectedItem.Text)
        End If

        If Not IsNothing(Tier3.SelectedItem) AndAlso Trim(Tier3.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectTier3")
            Session.Add("ProjectTier3", Tier3.SelectedItem.Text)
        End If

        If Not IsNothing(Tier4.SelectedItem) AndAlso Trim(Tier4.SelectedItem.Text).Length <> 0 Then
            Session.Remove("ProjectTier4")
            Session.Add("ProjectTier4", Tier4.SelectedItem.Text)
        End If

' An error on any field ends the copy at that field. Values already written stay in session, and
' the later fields are not saved.
PROC_ERR:

    End Sub

    ''' <summary>
    ''' Clearing is delegated entirely to bizClass.ClearProjectDirtyData, which uses a new instance
    ''' on each call, so the page keeps no business-object state between calls.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Dim MyBizServer As New bizClass()
        MyBizServer.ClearProjectDirtyData()
        MyBizServer = Nothing

PROC_ERR:

    End Sub


End Class
