' Manages the edit state and session checks of the requisition page. LockIncident and
' UnLockIncident switch the form's input and action controls off or on and record the result as
' "True" or "False" under the session key RequisitionLocked. SetLoginView then narrows what is
' enabled according to login type, permissions and whether a requisition ID is held in the
' session. Lookups go through a late-bound "EasyAccess.biz" object whose EAGet returns ADODB
' recordsets. Most handlers redirect to CustomError.aspx on error only when session "Tracing" is
' "False"; otherwise errors propagate.
Imports ADODB
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Requisition
    Inherits System.Web.UI.Page

    Private Sub NoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoButton.Click
        ' With Tracing set to any value other than "False", no handler is installed and errors
        ' surface normally instead of redirecting.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Restores the delete caption from an application-level string keyed by language plus "
        ' Delete", so language "English" reads Application("English Delete").
        DeleteRequisition.Text = Application(Session("Language") & " Delete")
        DeleteRequisition.Enabled = True
        ' Of the three buttons, only the delete button is left active once the confirmation is
        ' declined.
        YesButton.Enabled = False
        NoButton.Enabled = False
        Exit Sub
ErrorHandler:
        Response.Redirect("CustomError.aspx")
    End Sub

    Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim objEasyAccess As Object
        Dim mrs As New Recordset
        Dim countItem As Object
        Dim StatusValue As String

        countItem = 0

        StatusValue = Status.SelectedItem.Text
        ' The list is rebuilt on every status change, and a blank entry at index 0 means reasons
        ' begin at index 1.
        StatusReason.Items.Clear()
        StatusReason.Items.Add(" ")
        StatusReason.Items(0).Text = " "
        ' get each object defined in the data dictionary
        If Not IsNothing(Status.SelectedItem) And Trim(StatusValue) <> "" Then
            countItem = 0
            objEasyAccess = CreateObject("EasyAccess.biz")
            ' Fetches up to 9999 Reason values for this status within the Requisition module, in
            ' ascending order. Apostrophes in the status are doubled so the value stays inside the
            ' quoted SQL literal.
            mrs = objEasyAccess.EAGet("StatusReason", "Reason", "Status = '" & Replace(StatusValue, "'", "''") & "' AND EAModule = 'Requisition'", 9999, "Reason Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not mrs.EOF Then
                mrs.MoveFirst()
                While Not mrs.EOF
                    ' Null reasons are skipped without incrementing countItem, so it always holds
                    ' the index of the last item added. Rows "A", null, "B" produce the items " ",
                    ' "A", "B", leaving countItem at 2.
                    If Not IsDBNull(mrs("Reason").Value) Then
                        countItem += 1
                        StatusReason.Items.Add(mrs("Reason").Value)
                        StatusReason.Items(countItem).Text = mrs("Reason").Value
                    End If
                    mrs.MoveNext()
                End While
            End If
            mrs.Close()
            objEasyAccess = Nothing
        End If

        Exit Sub
ErrorHandler:
        Response.Redirect("CustomError.aspx")
    End Sub

    ''' <summary>
    ''' On a trapped error this returns Nothing, which for a Date is its default value of midnight,
    ''' January 1 of year 1, not a real time.
    ''' </summary>
    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim objEasyAccess = CreateObject("EasyAccess.biz")
        GetServerTime = objEasyAccess.GetServerTime()
        objEasyAccess = Nothing
        Exit Function
ErrorHandler:
        Return Nothing
    End Function
    ''' <summary>
    ''' Disables editing and every action button listed, including Save, Delete, Print and CreateKB.
    ''' </summary>
    Sub LockIncident()

        FirstName.Enabled = False
        CompanyDropDownList.Enabled = False
        LastName.Enabled = False
        Phone.Enabled = False
        EMail.Enabled = False
        City.Enabled = False
        CreateDate.Enabled = False
        CompletionDate.Enabled = False
        ContactID.Enabled = False
        AssignedDate.Enabled = False
        ServiceType.Enabled = False
        Duration.Enabled = False
        Sequence.Enabled = False
        Resolution.Enabled = False

        Submitter.Enabled = False
        Summary.Enabled = False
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
        DeleteRequisition.Enabled = False
        PrintRequisition.Enabled = False
        CreateKB.Enabled = False

        ' Removing the key before adding it leaves exactly one RequisitionLocked entry, now
        ' "True".
        Session.Remove("RequisitionLocked")
        Session.Add("RequisitionLocked", "True")

        Exit Sub
    End Sub

    ''' <summary>
    ''' This method has no error handler, so any failure propagates to the caller.
    ''' </summary>
    Sub UnLockIncident()

        FirstName.Enabled = True
        CompanyDropDownList.Enabled = True
        LastName.Enabled = True
        Phone.Enabled = True
        EMail.Enabled = True
        City.Enabled = True
        CreateDate.Enabled = True
        CompletionDate.Enabled = True
        ContactID.Enabled = True
        AssignedDate.Enabled = True
        ServiceType.Enabled = True
        Duration.Enabled = True
        Sequence.Enabled = True
        Resolution.Enabled = True

        Submitter.Enabled = True
        Summary.Enabled = True
        Priority.Enabled = True
        SLA.Enabled = True
        Priority.Enabled = True
        Version.Enabled = True
        AssignedToGroup.Enabled = True
        AssignedTo.Enabled = True
        Product.Enabled = True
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
        ' Unlocking enables editing and Save but still leaves Delete, Print and CreateKB disabled.
        DeleteRequisition.Enabled = False
        PrintRequisition.Enabled = False
        CreateKB.Enabled = False

        Session.Remove("RequisitionLocked")
        Session.Add("RequisitionLocked", "False")

        Exit Sub
    End Sub
    ''' <summary>
    ''' Only disables AssignedTo, AssignedToGroup, Delete, StartNewIncident and Save and never turns
    ''' them back on, so a later UnLockIncident call would re-enable the ones it touches.
    ''' </summary>
    Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim mrsApplication As New Recordset
        ' Both plain and LDAP contact logins are barred from changing the assignment fields.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            AssignedTo.Enabled = False
            AssignedToGroup.Enabled = False
        End If

        ' check if the user has permissions to delete a requisition
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition") Then
            DeleteRequisition.Enabled = False
        End If

        ' check if the user has permissions to create a new requisition
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Requisition") Then
            StartNewIncident.Enabled = False
            SaveIncident.Enabled = False
        End If

        ' Worklogs, attachments, associations, resolution and impacted areas are enabled only
        ' while a requisition ID is held in the session.
        If Session("RecordLockRequisitionID") Is Nothing Then
            Worklogs.Enabled = False
            Attach.Enabled = False
            IncidentAssociations.Enabled = False
            Resolution.Enabled = False
            ImpactedAreas.Enabled = False
        Else
            Worklogs.Enabled = True
            Attach.Enabled = True
            IncidentAssociations.Enabled = True
            Resolution.Enabled = True
            ImpactedAreas.Enabled = True
        End If

        Exit Function
ErrorHandler:
        Response.Redirect("CustomError.aspx")
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The session is abandoned before the redirect, so the login page starts without this
        ' user's session values.
        Session.Abandon()
        ' Passing False lets the current request finish instead of ending the response
        ' immediately.
        Response.Redirect("Login.aspx", False)
        Exit Sub
ErrorHandler:
        Response.Redirect("CustomError.aspx")
    End Sub

    ''' <summary>
    ''' Checks the Agents table first and falls back to the LDAPLogin table only when no agent row
    ''' exists. A trapped error returns False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim mrs As Recordset
        Dim objEasyAccess As Object
        Dim LoginUser As String
        LoginUser = Replace(Session("LoginID"), "'", "''")

        'check to see if the user's user status still logged in
        objEasyAccess = CreateObject("EasyAccess.biz")
        ' The login ID with apostrophes doubled is used in the filter, and at most one row is
        ' requested.
        mrs = objEasyAccess.EAGet("Agents", "Status", "AgentID ='" & LoginUser & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If mrs.EOF Then
            StillLoggedIn = False
            ' The agent recordset is closed here because the same variable is reused for the LDAP
            ' query, and the final Close releases whichever one is open.
            mrs.Close()
            objEasyAccess = Nothing

            'check to see if the user's user status exist as LDAP user
            objEasyAccess = CreateObject("EasyAccess.biz")
            mrs = objEasyAccess.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginUser & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If mrs.EOF Then
                StillLoggedIn = False
            Else
                ' In the LDAP branch a null status counts as logged in, whereas a null agent
                ' status counts as logged out.
                If Not IsDBNull(mrs("Status").Value) AndAlso mrs("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            mrs.MoveFirst()
            If IsDBNull(mrs("Status").Value) Then
                StillLoggedIn = False
            Else
                ' For an agent, only the exact value "Logged Out" means logged out, and any other
                ' non-null status returns True.
                If mrs("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        mrs.Close()
        objEasyAccess = Nothing
        Exit Function
ErrorHandler:
        Return False
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Pending data is saved before leaving, because the redirect leaves this page for the
        ' profile page.
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
        Response.Redirect("CustomError.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' As with the settings button, SaveDirtyData runs before the page moves on to the password
        ' change screen.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
        Response.Redirect("CustomError.aspx")
    End Sub


End Class
