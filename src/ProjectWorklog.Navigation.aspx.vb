' Handles the reset and navigation actions of the project worklog page. Most link handlers call
' SaveDirtyData and then redirect, some after setting session flag keys such as StartNewIncident
' or Priority1Redirect. RestoreDirtyData copies session keys prefixed ProjectWorklog back into the
' form controls, and ClearDirtyData removes those same ten keys. Clear_Worklog empties the form,
' the highlight keys and the record-lock key, reloads the version list for the current product,
' rebinds and reloads the page. Permission checks and the version and platform lookups all go
' through the EasyAccess.biz COM object.
Imports EasyAccess.BaseUtilities
Imports adodb

Partial Class ProjectWorklog
    Inherits System.Web.UI.Page


Public Sub Clear_Worklog()
    ' When Session("Tracing") is "False", any runtime error jumps to the empty ErrorHandler label
    ' and is silently dropped. With tracing on, errors propagate to the caller. Every trapped
    ' handler in this class follows this rule.
    If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

    ' Dropping the lock key releases this session's hold on the selected worklog row, and the
    ' delete button is disabled because no row is selected any more.
    Session.Remove("RecordLockProjectWorklogID")
    DeleteWorklog.Enabled = False
    DeleteWorklog.Text = Application.Item(Session("Language") & " Delete")

    Session.Remove("HighlightedProjectWorklogEntry")
    WorklogEntry.Text = ""
    Session.Remove("HighlightedProjectWorklogDate")
    WorklogDate.Text = ""
    Session.Remove("HighlightedProjectWorklogDuration")
    WorklogDuration.Text = ""
    Session.Remove("HighlightedProjectWorklog")
    WorklogID.Text = ""
    Session.Remove("RecordLockProjectWorklogID")
    Session.Remove("ProjectWorklogSelectionPageIndex")

    Session.Remove("HighlightedProjectWorklog")

    ' Index 0 must exist in Rate, Resource and Tier3, otherwise this throws and, with tracing off,
    ' the rest of the reset is skipped.
    Rate.Items.Item(0).Text = ""
    Rate.SelectedIndex = 0
    Resource.Items.Item(0).Text = ""
    Resource.SelectedIndex = 0
    Tier3.Items.Item(0).Text = ""
    Tier3.SelectedIndex = 0
    WorklogDate.Text = ""
    If Not IsNothing(Tier1.Text) Then
        Dim objBiz
        Dim objRS As New ADODB.Recordset
        Dim strTier1 As String
        ' Single quotes are doubled so the product can sit inside a SQL string literal, e.g.
        ' O'Neil becomes O''Neil.
        strTier1 = Replace(Tier1.Text, "'", "''")
        Tier2.Items.Clear()
        ' The blank placeholder keeps index 0 empty, so no version is selected after the list is
        ' reloaded.
        Tier2.Items.Add(" ")
        objBiz = CreateObject("EasyAccess.biz")
        objRS = objBiz.getVersionList("Project", strTier1, Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRS.EOF = False Then
            objRS.MoveFirst()
            While objRS.EOF = False
                ' Rows with a NULL Version are skipped, so only real versions become list items.
                If IsDBNull(objRS.Fields("Version").Value) = False Then
                    Tier2.Items.Add(objRS.Fields("Version").Value)
                End If
                objRS.MoveNext()
            End While
        End If
        objRS.Close()
        objBiz = Nothing
    End If
    Tier3.Items.Clear()
    Tier3.Items.Add("")
    Tier4.Items.Clear()
    Tier4.Items.Add("")
    ' ClearDirtyData removes the saved form keys, so RestoreDirtyData has nothing to put back into
    ' the emptied form.
    ClearDirtyData()
    BindData()
    AddWorklog.Text = Application.Item(Session("Language") & " Save")
    ' Redirecting to the page itself starts a fresh request, and it ends this one, so the lines
    ' after it do not run.
    Response.Redirect("ProjectWorklog.aspx")
    Exit Sub

ErrorHandler:
End Sub

 
Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
    If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

    SaveDirtyData()
    ' Read permission on the Incident module is required before leaving for the incident page, and
    ' the login id is quote-doubled first.
    If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
        ' The refusal is shown by writing a client-side VBScript MsgBox into the ErrorMessage
        ' label. The text is looked up in Application under the session language, a space and the
        ' English phrase.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
            & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") _
            & " "", vbInformation, """ & Session("MsgBoxTitle") _
            & """</script>"
        Exit Sub
    End If

    Session.Remove("StartNewIncident")
    ' Remove then Add leaves exactly one StartNewIncident value, "True", in the session.
    Session.Add("StartNewIncident", "True")
    Response.Redirect("Incident.aspx")

    Exit Sub

ErrorHandler:
End Sub

Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
    'This function checks that an agent has been granted permissions from the Agent to Permission table.
    'If not then return false so that the calling part of the program can restrict what they can do in
    'a specific module.
    If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

    ' LDAP logins are checked as the shared login-type name rather than the individual agent, so
    ' every LDAP agent or contact gets the same permissions.
    If Session("LoginType") = "LDAP-Agent" Then
        AgentID = "LDAP-Agent"
    End If
    If Session("LoginType") = "LDAP-Contact" Then
        AgentID = "LDAP-Contact"
    End If
    Dim objBiz = CreateObject("EasyAccess.biz")
    ' If the COM call fails while tracing is off, nothing is assigned and the Boolean function
    ' returns False, so an error denies access.
    CheckPermissions = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
    objBiz = Nothing

    Exit Function

ErrorHandler:
End Function

''' <summary>
''' Writes each saved ProjectWorklog session value back into its control, and only for keys that
''' exist. A missing key leaves that control as it is.
''' </summary>
Sub RestoreDirtyData()
    If Not IsNothing(Session("ProjectWorklogResource")) = True Then
        If Resource.Items.Count < 1 Then Resource.Items.Add(" ")
        ' An item whose text matches the saved text is selected; if none matches, the saved text
        ' is shown by renaming the first item (a placeholder is added first when the list is empty).
        Dim AgentItem As ListItem = Resource.Items.FindByText(Session("ProjectWorklogResource"))
        If AgentItem Is Nothing Then
            Resource.SelectedIndex = 0
            Resource.SelectedItem.Text = Session("ProjectWorklogResource")
        Else
            Resource.SelectedIndex = Resource.Items.IndexOf(AgentItem)
        End If
    End If
    If Not IsNothing(Session("ProjectWorklogRate")) = True Then
        If Rate.Items.Count < 1 Then Rate.Items.Add(" ")
        Dim RateItem As ListItem = Rate.Items.FindByText(Session("ProjectWorklogRate"))
        If RateItem Is Nothing Then
            Rate.SelectedIndex = 0
            Rate.SelectedItem.Text = Session("ProjectWorklogRate")
        Else
            Rate.SelectedIndex = Rate.Items.IndexOf(RateItem)
        End If
    End If
    ' For Tier3, Tier2 and Tier4 no match is searched for: the first item is always selected and
    ' renamed to the saved text. An empty list gets a placeholder first.
    If Not IsNothing(Session("ProjectWorklogTier3")) = True Then
        If Tier3.Items.Count < 1 Then Tier3.Items.Add(" ")
        Tier3.SelectedIndex = 0
        Tier3.SelectedItem.Text = Session("ProjectWorklogTier3")
    End If
    If Not IsNothing(Session("ProjectWorklogTier2")) = True Then
        If Tier2.Items.Count < 1 Then Tier2.Items.Add(" ")
        Tier2.SelectedIndex = 0
        Tier2.SelectedItem.Text = Session("ProjectWorklogTier2")
    End If
    If Not IsNothing(Session("ProjectWorklogTier4")) = True Then
        If Tier4.Items.Count < 1 Then Tier4.Items.Add(" ")
        Tier4.SelectedIndex = 0
        Tier4.SelectedItem.Text = Session("ProjectWorklogTier4")
    End If
    If Not IsNothing(Session("ProjectWorklogWorklogDate")) = True Then
        WorklogDate.Text = Session("ProjectWorklogWorklogDate")
    End If
    If Not IsNothing(Session("ProjectWorklogWorklogDuration")) = True Then
        WorklogDuration.Text = Session("ProjectWorklogWorklogDuration")
    End If
    If Not IsNothing(Session("ProjectWorklogWorklogEntry")) = True Then
        WorklogEntry.Text = Session("ProjectWorklogWorklogEntry")
    End If
    If Not IsNothing(Session("ProjectWorklogTier1")) = True Then
        Tier1.Text = Session("ProjectWorklogTier1")
    End If
    If Not IsNothing(Session("ProjectWorklogWorklogID")) = True Then
        WorklogID.Text = Session("ProjectWorklogWorklogID")
    End If
End Sub

''' <summary>
''' Removes exactly the ten keys that RestoreDirtyData reads, so after this call it restores
''' nothing.
''' </summary>
Sub ClearDirtyData()
    Session.Remove("ProjectWorklogWorklogEntry")
    Session.Remove("ProjectWorklogWorklogDuration")
    Session.Remove("ProjectWorklogWorklogDate")
    Session.Remove("ProjectWorklogResource")
    Session.Remove("ProjectWorklogRate")
    Session.Remove("ProjectWorklogTier1")
    Session.Remove("ProjectWorklogTier2")
    Session.Remove("ProjectWorklogTier3")
    Session.Remove("ProjectWorklogTier4")
    Session.Remove("ProjectWorklogWorklogID")
End Sub


    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' The OpenProjectRedirect flag is set to "True" for the search page, and the stored search
        ' grid page is dropped.
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " _
                & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") _
                & " "", vbInformation, """ & Session("MsgBoxTitle") _
                & """</script>"
            Exit Sub
        End If

        ' Two flags go to Search.aspx: Priority1Redirect is "True" and OpenIncidentRedirect is
        ' "False".
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Response.Redirect("Search.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()

        ' Each KBSearch key is removed before it is copied from the matching incident
        ' categorization key. When the incident value is absent, no stale search value from an
        ' earlier visit remains.
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) = True Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) = True Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) = True Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) = True Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If
        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")

        Exit Sub

ErrorHandler:
    End Sub

    Private Sub ReverseWorklogOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReverseWorklogOrder.Click
        ' Any value other than "Desc", including no value at all, becomes "Desc", so the first
        ' click gives Desc, the next Asc, and so on. BindData then redraws the list in the new
        ' order.
        If Session("WorklogOrder") = "Desc" Then
            Session.Remove("WorklogOrder")
            Session.Add("WorklogOrder", "Asc")
        Else
            Session.Remove("WorklogOrder")
            Session.Add("WorklogOrder", "Desc")
        End If
        BindData()
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Each of these navigation handlers calls SaveDirtyData before redirecting to its target
        ' page.
        SaveDirtyData()
        Response.Redirect("ProjectSearch.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("Project.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProjectResources.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProjectPhases.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProjectItems.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProjectTracking.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        SaveDirtyData()
        Response.Redirect("ProjectAssociations.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Tier2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tier2.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A missing LoggedIn key means the session has expired, so the user is sent to the login
        ' page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim strPlatform As String
        Dim arrGetList(4)
        Dim objRS As New ADODB.RecordSet

        ' Platform and database lists are reset to a single blank item, because any previous
        ' choice depended on the old version.
        Tier3.Items.Clear()
        Tier3.Items.Add(" ")
        Tier4.Items.Clear()
        Tier4.Items.Add(" ")
        ' A Tier2 item must be selected, because its text is used in the query below.
        If Not IsNothing(Tier1.Text) And Not IsNothing(Tier2.SelectedItem) Then
            strPlatform = ""
            Dim objBiz = CreateObject("EasyAccess.biz")
            ' Matches platforms for this product and version that either have no company or belong
            ' to a company that is the name of a group the logged-in agent is a member of. The
            ' lookup returns at most 9999 rows, sorted by platform.
            objRS = objBiz.EAGet("Categorizations", "Platform", "Product = '" & Replace(Tier1.Text, "'", "''") & "' And Version = '" _
                & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And (Company is NULL or Company = '') " _
                & "or (Product = '" & Replace(Tier1.Text, "'", "''") & "' And Version = '" _
                & Replace(Tier2.SelectedItem.Text, "'", "''") & "' And Company in (select GroupName from Groups " _
                & "where GroupID in (select GroupID from GroupMembers where AgentID = '" & Replace(Session("LoginID"), "'", "''") _
                & "')))", 9999, "Platform Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If objRS.EOF = False Then
                objRS.MoveFirst()
                While objRS.EOF = False
                    If IsDBNull(objRS.Fields("Platform").Value) = False Then
                        ' Because rows arrive sorted by platform, comparing each row with the last
                        ' one added removes duplicates. For rows A, A, B only A and B are added,
                        ' and NULL rows are skipped without changing strPlatform.
                        If strPlatform <> objRS.Fields("Platform").Value Then
                            Tier3.Items.Add(objRS.Fields("Platform").Value)
                        End If
                        strPlatform = objRS.Fields("Platform").Value
                    End If
                    objRS.MoveNext()
                End While
            End If
            objRS.Close()
            objBiz = Nothing
        End If
        Exit Sub
ErrorHandler:
    End Sub

End Class
