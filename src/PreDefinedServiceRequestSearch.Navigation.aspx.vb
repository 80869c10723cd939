' Handles the navigation links, label translation and tooltips of the pre-defined service request
' search page, plus a check that the user is still signed in. Most click handlers only set or
' clear session flags and then redirect, and the target page reads those flags to decide what to
' show. Logout and StillLoggedIn are linked through the stored agent status: logout writes "Logged
' Out", and StillLoggedIn treats that value as signed off. ClearDirtyData removes incident and
' template values kept in session. Error handling in each handler depends on the session "Tracing"
' value: only the string "False" turns on error suppression.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class PreDefinedServiceRequestSearch
    Inherits System.Web.UI.Page

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' With Tracing "False", any failing step is skipped and the rest still run, so the session
        ' is abandoned and the redirect happens even if the lock delete or status save fails.
        If Session.Item("Tracing") = "False" Then On Error Resume Next
        Dim GlobalResult As Object
        Dim RecLock As String
        ' Builds a filter on LockOwner and doubles single quotes so the ID stays inside the
        ' literal. For example, O'Neil becomes LockOwner = 'O''Neil'.
        RecLock = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        Dim objbizClass As Object
        objbizClass = CreateObject("EasyAccess.biz")
        Dim AgentLoggedOut As String
        ' Deletes every record lock owned by this login so other users can open those records
        ' after logout.
        GlobalResult = objbizClass.EADelete("RecordLock", RecLock, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objbizClass = Nothing
        AgentLoggedOut = Replace(Session("LoginID"), "'", "''")
        objbizClass = CreateObject("EasyAccess.biz")
        ' Stores the "Logged Out" status that StillLoggedIn later reads back as signed off.
        GlobalResult = objbizClass.SaveAgentStatus(AgentLoggedOut, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objbizClass = Nothing
        ' The session is abandoned before the redirect, so Login.aspx starts without any of this
        ' user's session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
LocalError:
    End Sub

    Function StillLoggedIn() As Boolean
        ' On an error the function jumps to its end and returns whatever was last assigned, which
        ' is False if nothing was set yet.
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError

        Dim AgentID As String
        AgentID = Replace(Session("LoginID"), "'", "''")
        Dim objbizClass As Object
        objbizClass = CreateObject("EasyAccess.biz")
        Dim RS As ADODB.Recordset
        ' Looks up the login in Agents first; the LDAPLogin table is checked only when no agent
        ' row exists.
        RS = objbizClass.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If RS.EOF = True Then
            StillLoggedIn = False
            ' The first recordset is closed before RS is reused for the LDAPLogin query. The close
            ' at the end then closes whichever recordset is current.
            RS.Close()
            objbizClass = Nothing
            objbizClass = CreateObject("EasyAccess.biz")
            RS = objbizClass.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If RS.EOF = True Then
                StillLoggedIn = False
            Else
                ' A null Status in LDAPLogin counts as signed in, because the AndAlso check fails
                ' and the Else branch runs. In Agents, a null Status counts as signed out.
                If Not IsDBNull(RS.Fields("Status").Value) AndAlso RS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            RS.MoveFirst()
            ' In Agents, only a non-null Status other than "Logged Out" counts as signed in. For
            ' example, "Available" gives True, while null or "Logged Out" gives False.
            If IsDBNull(RS.Fields("Status").Value) = True Then
                StillLoggedIn = False
            ElseIf RS.Fields("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        RS.Close()
        objbizClass = Nothing
LocalError:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("ChangePassword.aspx")
LocalError:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("ChangeProfile.aspx")
LocalError:
    End Sub

    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        ' The two search flags are kept mutually exclusive: this one is set and Priority1Redirect
        ' is removed, so Search.aspx sees only the open-incidents request.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Response.Redirect("Search.aspx")
LocalError:
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        ' This handler does the reverse of LinkButton2_Click. It sets the priority-1 flag and
        ' clears OpenIncidentRedirect.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Response.Redirect("Search.aspx")
LocalError:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Session.Remove("StartNewIncident")
        ' The flag tells Incident.aspx to begin a new incident rather than reopen one.
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
LocalError:
    End Sub

    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("Company.aspx")
LocalError:
    End Sub

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("Contact.aspx")
LocalError:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        ' The target page comes from session, so this link goes wherever ConsolePage was last set.
        Response.Redirect(Session("ConsolePage"))
LocalError:
    End Sub

    Sub ClearDirtyData()
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Dim ClearBizClass As bizClass
        ClearBizClass = New bizClass()
        ' Incident values kept in session are cleared through bizClass before the template keys
        ' below.
        ClearBizClass.ClearIncidentDirtyData()
        ClearBizClass = Nothing
        ' The template page's own dirty data too, or it is put back over the template opened next.
        For Each Key As String In New String() {"Summary", "Priority", "Status", "SLA", "Product", "Version", "Platform", "Database", "AssignedToGroup", "AssignedTo", "Resolution"}
            ' Each key is the prefix plus a field name. For example, "Summary" removes
            ' "PreDefinedServiceRequestSummary".
            Session.Remove("PreDefinedServiceRequest" & Key)
        Next
        ' Both the request field name and its value are dropped together, so neither one is left
        ' behind for the next template.
        Session.Remove("ServiceRequestRequestField")
        Session.Remove("ServiceRequestRequestFieldValue")
LocalError:
    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        ' Each tier key is removed before it is re-added, so a tier from an earlier search does
        ' not linger. If IncidentVersion is Nothing, KBSearchTier2 simply stays absent.
        Session.Remove("KBSearchTier1")
        If IsNothing(Session("IncidentProduct")) = False Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If IsNothing(Session("IncidentVersion")) = False Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If IsNothing(Session("IncidentPlatform")) = False Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If IsNothing(Session("IncidentDatabase")) = False Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        Session.Remove("KBIncidentSearch")
        ' This flag tells KnowledgebaseSearch.aspx that the tiers come from the current incident.
        Session.Add("KBIncidentSearch", "True")
        Response.Redirect("KnowledgebaseSearch.aspx")
LocalError:
    End Sub

    Private Sub QuickTicket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickTicket.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("QuickTicket.aspx")
LocalError:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("AdministratorConsole.aspx")
LocalError:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session.Item("Tracing") = "False" Then On Error GoTo LocalError
        Response.Redirect("Search.aspx")
LocalError:
    End Sub

    Public Sub Translate()
        ' Each label is looked up in Application state under the language name, a space and the
        ' English label text. For example, with Language "English" this reads "English Incident
        ' Search". A missing entry returns Nothing, which leaves the control's text empty.
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Incident Search")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Incident.Text = Application.Item(Session("Language") & " Incident")
        IncidentIDLabel.Text = Application.Item(Session("Language") & " Incident ID")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        AssignedToLabel1.Text = Application.Item(Session("Language") & " Assigned Group")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        StatusLabel1.Text = Application.Item(Session("Language") & " Status")
        SearchCriteriaLabel.Text = Application.Item(Session("Language") & " Search Criteria")
        SelectCriteriaLabel.Text = Application.Item(Session("Language") & " Select Criteria")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        Me.LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        Me.StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        ' QuickSearch shares the " Search" key with SearchButton, so both always show the same
        ' text.
        QuickSearch.Text = Application.Item(Session("Language") & " Search")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
    End Sub

    Public Sub LoadToolTip()
        ' Tooltips are set only for English; for any other language they are left unchanged.
        If Session.Item("Language") = "English" Then
            Me.IncidentID.ToolTip = "Please enter the IncidentID"
            Me.QuickSearch.ToolTip = "Click here to perform the Search"
            Me.SearchButton.ToolTip = "Current Page - Search Incidents"
            Me.Incident.ToolTip = "Click here to create and update Incidents"
            ' The tooltip tells users to type a SQL WHERE-clause expression in the advanced
            ' criteria box.
            Me.AdvancedSearchCriteria.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            Me.SearchCriteriaLabel.ToolTip = "Enter Search Criteria expressed as SQL Where clause syntax"
            Me.ClearButton.ToolTip = "Click here to clear out all fields and the Search Results"
            Me.PriorityLabel.ToolTip = "Please select the Priority to search for"
            Me.IncidentIDLabel.ToolTip = "Please enter the IncidentID to search for"
            Me.AssignedToLabel.ToolTip = "Please select the Assigned To Agent to search for"
            Me.AssignedToLabel1.ToolTip = "Please select the Assigned To Group to search for"
            Me.StatusLabel1.ToolTip = "Please select the Status to search for"
            Me.SaveSrchCheckBox.ToolTip = "Click here to save the current search parameters"
            Me.DataGrid1.ToolTip = "Click on an Incident ID to go to that Incident"
        End If
    End Sub
End Class
