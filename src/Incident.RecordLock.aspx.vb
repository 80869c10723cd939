' Switches the incident page's input controls between read-only and editable, and applies
' per-login limits to its buttons and tabs. LockIncident and UnLockIncident flip the same set of
' fields and record the outcome under the session key IncidentLocked as the string "True" or
' "False". SetLoginView reads LoginType, LoginID and RecordLockIncidentID from session to narrow
' what the current login may do. When it runs after either lock method, its settings win for the
' controls they share, such as SaveIncident, CreateChange and Resolution. The click handlers leave
' the page: logout ends the session first, while the settings and password links call
' SaveDirtyData before redirecting.
Imports System.Data.SqlClient
Imports PridavexBiz

Partial Public Class Incident
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Disables every data-entry field and the save, delete, print and knowledge-base buttons.
    ''' CreateProblem, CreateChange and RelateToProblem stay enabled, so a locked incident can still
    ''' be escalated or linked.
    ''' </summary>
    Public Sub LockIncident()

        FirstName.Enabled = False
        CompanyDropDownList.Enabled = False
        LastName.Enabled = False
        Phone.Enabled = False
        EMail.Enabled = False
        City.Enabled = False
        CreateDate.Enabled = False
        ContactID.Enabled = False
        AssignedDate.Enabled = False
        ServiceType.Enabled = False
        StartDate.Enabled = False
        Duration.Enabled = False
        Sequence.Enabled = False
        Resolution.Enabled = False
        Submitter.Enabled = False
        Summary.Enabled = False
        Vendor.Enabled = False
        Priority.Enabled = False
        SLA.Enabled = False
        Priority.Enabled = False
        Version.Enabled = False
        AssignedToGroup.Enabled = False
        AssignedTo.Enabled = False
        Product.Enabled = False
        Version.Enabled = False
        Platform.Enabled = False
        Database.Enabled = False
        Address.Enabled = False
        State.Enabled = False
        Zip.Enabled = False
        Status.Enabled = False
        AssignedTo.Enabled = False
        AssignedToGroup.Enabled = False
        ServiceType.Enabled = False
        Duration.Enabled = False
        Resolution.Enabled = False
        AssignedDate.Enabled = False
        SaveIncident.Enabled = False
        DeleteIncident.Enabled = False
        CreateProblem.Enabled = True
        CreateChange.Enabled = True
        RelateToProblem.Enabled = True
        PrintIncident.Enabled = False
        CreateKB.Enabled = False
        BusinessUnit.Enabled = False
        SiteDropDownList.Enabled = False
        Organization.Enabled = False
        Department.Enabled = False
        AssetDropDownList.Enabled = False
        StatusReason.Enabled = False
        ResolutionDate.Enabled = False
        Impact.Enabled = False
        Urgency.Enabled = False
        Manager.Enabled = False
        DefaultGroup.Enabled = False
        VendorContact.Enabled = False
        Ticket.Enabled = False
        VendorEmail.Enabled = False
        VendorPhone.Enabled = False
        ' Remove followed by Add leaves one IncidentLocked entry. It is stored as a string rather
        ' than a Boolean, so readers of the key must compare against "True".
        Session.Remove("IncidentLocked")
        Session.Add("IncidentLocked", "True")
    End Sub

    ''' <summary>
    ''' Re-enables the fields that LockIncident disables, plus SaveIncident. DeleteIncident,
    ''' PrintIncident and CreateKB stay disabled here as well, so unlocking alone never turns them
    ''' on.
    ''' </summary>
    Public Sub UnLockIncident()

        FirstName.Enabled = True
        CompanyDropDownList.Enabled = True
        LastName.Enabled = True
        Phone.Enabled = True
        EMail.Enabled = True
        StartDate.Enabled = True
        City.Enabled = True
        CreateDate.Enabled = True
        ContactID.Enabled = True
        AssignedDate.Enabled = True
        ServiceType.Enabled = True
        Duration.Enabled = True
        Sequence.Enabled = True
        Resolution.Enabled = True
        Submitter.Enabled = True
        Summary.Enabled = True
        Vendor.Enabled = True
        Priority.Enabled = True
        SLA.Enabled = True
        Priority.Enabled = True
        Version.Enabled = True
        AssignedToGroup.Enabled = True
        AssignedTo.Enabled = True
        Product.Enabled = True
        Version.Enabled = True
        Platform.Enabled = True
        Database.Enabled = True
        Address.Enabled = True
        State.Enabled = True
        Zip.Enabled = True
        Status.Enabled = True
        AssignedTo.Enabled = True
        AssignedToGroup.Enabled = True
        ServiceType.Enabled = True
        Duration.Enabled = True
        Resolution.Enabled = True
        AssignedDate.Enabled = True
        SaveIncident.Enabled = True
        DeleteIncident.Enabled = False
        CreateProblem.Enabled = True
        CreateChange.Enabled = True
        RelateToProblem.Enabled = True
        PrintIncident.Enabled = False
        CreateKB.Enabled = False
        BusinessUnit.Enabled = True
        SiteDropDownList.Enabled = True
        Organization.Enabled = True
        Department.Enabled = True
        AssetDropDownList.Enabled = True
        StatusReason.Enabled = True
        ResolutionDate.Enabled = True
        Impact.Enabled = True
        Urgency.Enabled = True
        Manager.Enabled = True
        DefaultGroup.Enabled = True
        VendorContact.Enabled = True
        Ticket.Enabled = True
        VendorEmail.Enabled = True
        VendorPhone.Enabled = True
        Session.Remove("IncidentLocked")
        Session.Add("IncidentLocked", "False")
    End Sub
    ''' <summary>
    ''' Works on top of whatever enabled state the page already has. Apart from CreateProblem,
    ''' CreateChange and the record tabs, it only disables controls, so it never grants the other
    ''' controls more than the lock methods left them.
    ''' </summary>
    Public Function SetLoginView()
        ' Any runtime error jumps to ErrHandler, which is empty. The function then stops at the
        ' failing line, and every control after it keeps its current state. Both Tracing branches
        ' below install this same handler.
        On Error GoTo ErrHandler
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        Else
            On Error GoTo ErrHandler

        End If
        ' Contact logins, including LDAP contacts, cannot reassign the incident to a person or a
        ' group.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            AssignedTo.Enabled = False
            AssignedToGroup.Enabled = False
        End If
        ' Single quotes in the login ID are doubled before it is passed to CheckPermissions; for
        ' example, O'Neil is passed as O''Neil.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Incident") = False Then
            DeleteIncident.Enabled = False
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = True Then
            CreateProblem.Enabled = True
        End If
        ' Without Create rights on Incident, starting a new incident and saving are both blocked,
        ' even if UnLockIncident had enabled SaveIncident.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then
            StartNewIncident.Enabled = False
            SaveIncident.Enabled = False
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") = False Then
            CreateChange.Enabled = False
        Else
            CreateChange.Enabled = True
        End If

        ' Without a RecordLockIncidentID, the record tabs are disabled. When the ID is present
        ' they are enabled, and this also turns Resolution back on after LockIncident has disabled
        ' it.
        If Session("RecordLockIncidentID") Is Nothing Then
            Worklogs.Enabled = False
            Attach.Enabled = False
            Audit.Enabled = False
            IncidentAssociations.Enabled = False
            Resolution.Enabled = False
            ImpactedAreas.Enabled = False
            Attributes.Enabled = False
            Approvals.Enabled = False
        Else
            Worklogs.Enabled = True
            Attach.Enabled = True
            Audit.Enabled = True
            IncidentAssociations.Enabled = True
            Resolution.Enabled = True
            ImpactedAreas.Enabled = True
            Attributes.Enabled = True
            Approvals.Enabled = True
        End If


        Exit Function
ErrHandler:

    End Function

    ''' <summary>
    ''' Abandons the session before redirecting, so the old login's session values are discarded and
    ''' Login.aspx starts fresh.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo ErrHandler
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        Else
            On Error GoTo ErrHandler

        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub
ErrHandler:

    End Sub

    ''' <summary>
    ''' Any error, including one raised inside SaveDirtyData, ends the handler silently through the
    ''' empty ErrHandler. In that case the user stays on this page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        On Error GoTo ErrHandler
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        Else
            On Error GoTo ErrHandler

        End If
        ' SaveDirtyData runs first, while this page's controls are still available, and only then
        ' does the redirect move the user to the profile page.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        Exit Sub
ErrHandler:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        On Error GoTo ErrHandler
        If Session("Tracing") = "False" Then
            On Error GoTo ErrHandler
        Else
            On Error GoTo ErrHandler

        End If
        ' Follows the same order as ChangeSettings_Click: SaveDirtyData is called before the
        ' redirect to the password page.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

        Exit Sub
ErrHandler:

    End Sub

End Class
