' Handles navigation away from the known error search page, plus logout, a login-status check and
' the first step of deleting a saved search. GoneOut copies the search form's current criteria,
' sort choices and grid page into session keys. The link handlers mostly call SaveDirtyData, then
' redirect, and some set session flags that the target page reads. Logout removes the agent's
' record locks and marks the agent "Logged Out" before abandoning the session. StillLoggedIn
' checks that same status on the Agents table, then on LDAPLogin. In most handlers, error trapping
' is switched on only when Session("Tracing") is "False".
Partial Class KnownErrorSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each value is removed and then added, so every key holds only the latest form state. Reading
    ''' SelectedItem.Value or SelectedItem.Text needs an item selected in each list.
    ''' </summary>
    Sub GoneOut()
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")

        Session.Remove("KnownErrorId")
        Session.Add("KnownErrorID", KnownErrorID.Text)

        Session.Remove("Priority")
        Session.Add("Priority", Priority.SelectedItem.Value)

        Session.Remove("AssignedTo")
        Session.Add("AssignedTo", AssignedTo.SelectedItem.Value)

        Session.Remove("Company")
        Session.Add("Company", CompanyDropDown.SelectedItem.Value)

        Session.Remove("Contact")
        Session.Add("Contact", Manager.SelectedItem.Value)

        Session.Remove("AssignToGroup")
        Session.Add("AssignToGroup", AssignToGroup.SelectedItem.Value)

        Session.Remove("Status")
        Session.Add("Status", Statusdropdownlist.SelectedItem.Value)

        Session.Remove("Sdate")
        Session.Add("Sdate", SDate.Text)

        Session.Remove("Edate")
        Session.Add("Edate", EDate.Text)

        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)

        Session.Remove("SortBy")
        ' SortBy and SortOrder are stored as list positions (SelectedIndex), not values, so the
        ' stored numbers only mean something if the list order stays the same.
        Session.Add("SortBy", SortBy.SelectedIndex)

        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)

        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)

        Session.Remove("PageNum")
        ' Zero-based page of DataGrid1, so the grid can be put back on the page the user was
        ' viewing.
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)

        Session.Remove("PreSavedCriteria")
        ' Unlike the other lists, this one stores the visible Text of the chosen saved search, not
        ' its Value.
        Session.Add("PreSavedCriteria", PreSavedCriteria.SelectedItem.Text)

    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        ' When tracing is not "False", errors are not trapped and show up as normal exceptions;
        ' otherwise each failing step is skipped and the next one runs.
        If Session("Tracing") = "False" Then
            On Error Resume Next
        End If
        Dim LockOwner As String
        ' Single quotes in the login ID are doubled so that it fits inside the quoted filter
        ' string LockOwner = '...'.
        LockOwner = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        Dim objComment
        Dim ReturnValue
        objComment = CreateObject("EasyAccess.biz")
        With objComment
            ' Deletes the RecordLock rows that match the LockOwner filter, so other users are not
            ' left blocked by this agent's locks after logout.
            ReturnValue = .EADelete("RecordLock", LockOwner, 0, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        objComment = Nothing


        Dim statusBizObject
        Dim escapedLoginID As String

        escapedLoginID = Replace(Session("LoginID"), "'", "''")
        statusBizObject = CreateObject("EasyAccess.biz")
        With statusBizObject
            ' Sets the agent's status to "Logged Out", the same value StillLoggedIn treats as not
            ' logged in.
            ReturnValue = .SaveAgentStatus(escapedLoginID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        statusBizObject = Nothing

        ' Abandon comes after both calls because they still read LoginID, LoginType and SessionID
        ' from the session.
        Session.Abandon()

        Response.Redirect("Login.aspx")
RecordError:

    End Sub

    '************************************************************************************
    'The following function checks to see whether or not the current agent is still
    'logged in.
    '************************************************************************************
    Public Function StillLoggedIn() As Boolean
        ' With trapping on, any error jumps to RecordError and the function returns its default
        ' value, False.
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        Dim Agent As String
        Agent = Replace(Session("LoginID"), "'", "''")
        Dim objAgentStatus
        objAgentStatus = CreateObject("EasyAccess.biz")
        Dim rsAgentStatus As ADODB.Recordset
        With objAgentStatus
            ' Asks for at most one Status row for this agent from Agents. If no row comes back,
            ' the LDAPLogin table is tried next.
            rsAgentStatus = .EAGet("Agents", "Status", "AgentID ='" & Agent & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With
        If rsAgentStatus.EOF Then
            StillLoggedIn = False
            rsAgentStatus.Close()
            objAgentStatus = Nothing
            objAgentStatus = CreateObject("EasyAccess.biz")
            With objAgentStatus
                rsAgentStatus = .EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & Agent & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With
            If rsAgentStatus.EOF Then
                StillLoggedIn = False
            Else
                ' An LDAP user counts as logged in unless Status is "Logged Out". A null Status
                ' gives True here, while a null Status in Agents gives False.
                If Not IsDBNull(rsAgentStatus.Fields("Status").Value) AndAlso rsAgentStatus.Fields("Status").Value = "Logged Out" Then
                    StillLoggedin = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' A row with Status "Available" gives True, a row with "Logged Out" gives False, and a
            ' null Status gives False.
            rsAgentStatus.MoveFirst()
            If IsDBNull(rsAgentStatus.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rsAgentStatus.Fields("Status").Value = "Logged Out" Then
                    StillLoggedin = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        ' Closes whichever recordset is current: the Agents one, or the LDAPLogin one that
        ' replaced it.
        rsAgentStatus.Close()
        objAgentStatus = Nothing
RecordError:
    End Function

    '************************************************************************************
    'The following function is used to redirect users to the Change Password Window.
    '************************************************************************************
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        ' SaveDirtyData runs before the redirect, so its work happens while this page's controls
        ' are still available.
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the Change Settings Window.
    '************************************************************************************
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'Code to call Open Incidents page
    '************************************************************************************
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        ' OpenKnownErrorRedirect is set, and Priority1Redirect and the stored grid page are
        ' removed, so the reloaded search page finds only this flag and no earlier page number.
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("KnownErrorSearch.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'Code to Redirect to Incident Search Page
    '************************************************************************************
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The reverse of LinkButton2_Click: Priority1Redirect is set and OpenKnownErrorRedirect is
        ' cleared, so the two flags are not both present.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenKnownErrorRedirect")
        Response.Redirect("KnownErrorSearch.aspx")
    End Sub
    '************************************************************************************
    'Starts the New Incident Page.
    '************************************************************************************
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' KnownError.aspx receives the StartNewKnownError flag through the session.
        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the Knowledge Worklog
    'entry window.
    '************************************************************************************
    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorWorklog.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the Knowledge Base Attachment
    'entry window.
    '************************************************************************************
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAttachments.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the  Audit window.
    '************************************************************************************
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAudit.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the Associations window.
    '************************************************************************************
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        Response.Redirect("KnownErrorAssociations.aspx")
RecordError:
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the Console window.
    '************************************************************************************
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        SaveDirtyData()
        ' The target comes from Session("ConsolePage"), so this link goes wherever that key points
        ' for the current user.
        Response.Redirect(Session("ConsolePage"))
RecordError:
    End Sub
    '************************************************************************************
    'The following function is used to redirect users to the Knowledgebase window.
    '************************************************************************************
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        If Session("Tracing") = "False" Then
            On Error GoTo RecordError
        End If
        ' Each tier key is removed first and set again only if its known error value exists. For
        ' example, with only a product stored, KBSearchTier1 gets it and tiers 2 to 4 stay empty
        ' instead of keeping old values.
        Session.Remove("KBSearchTier1")
        If IsNothing(Session("KnownErrorProduct")) = False Then
            Session.Add("KBSearchTier1", Session("KnownErrorProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If IsNothing(Session("KnownErrorVersion")) = False Then
            Session.Add("KBSearchTier2", Session("KnownErrorVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If IsNothing(Session("KnownErrorPlatform")) = False Then
            Session.Add("KBSearchTier3", Session("KnownErrorPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If IsNothing(Session("KnownErrorDatabase")) = False Then
            Session.Add("KBSearchTier4", Session("KnownErrorDatabase"))
        End If
        ' KBKnownErrorSearch tells the knowledge base search page that the call came from a known
        ' error.
        Session.Remove("KBKnownErrorSearch")
        Session.Add("KBKnownErrorSearch", "True")


        Response.Redirect("KnowledgebaseSearch.aspx")
RecordError:
    End Sub
    '*************************************************************************
    'This function is called when the user clicks on the Delete button.
    '*************************************************************************
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click
        ' Need to show another button with an "Are you sure" message.

        If IsNothing(PreSavedCriteria.SelectedItem) Then
            ' The message is written out as client-side VBScript that shows a MsgBox. The text is
            ' looked up in Application under the language code followed by the English message,
            ' for example "EN Please select a Search Criteria to delete.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Search Criteria to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

            Exit Sub
        Else
            ' An item that is selected but whose text is blank or only spaces is refused in the
            ' same way as no selection.
            If Trim(PreSavedCriteria.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Search Criteria to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"

                Exit Sub
            End If
        End If
        ' This is only the first step: the Delete button is disabled and relabelled with the
        ' localized "Are you sure?", and the Yes and No buttons are enabled so the user can
        ' confirm or cancel.
        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
        Yes.Enabled = True
        No.Enabled = True

    End Sub

End Class
