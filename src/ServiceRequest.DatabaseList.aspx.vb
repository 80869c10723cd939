' Rebuilds the assignment choices on a service request form and keeps its state in step with the
' session. When the Database selection changes, the selected Product, Version, Platform and
' Database filter a business-object lookup of assignee groups. A matching group may become the
' default, and the selected group's available agents are then reloaded into AssignedTo. Choosing
' Closed or Resolved fills in and highlights the resolution fields. Other routines lock or unlock
' the form controls, tune the view for contact logins, check login status against the Agents and
' LDAPLogin tables, and redirect to the logout and profile pages.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

    Private Sub Database_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Database.SelectedIndexChanged

        ' Only when Tracing is exactly "False" does a runtime error jump to the empty err_err
        ' label, so the handler just ends; otherwise the error propagates.
        If Session("Tracing") = "False" Then On Error GoTo err_err
        Dim tempSelectedItem As String

        ' With no LoggedIn entry, the user is sent to the login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Bound 4 gives five slots, 0 to 4; only 0 to 3 are filled below, so slot 4 stays Nothing.
        Dim strArray1(4) As Object
        Dim ds1 As DataSet

        ' Read before AssignedToGroup is cleared, so the current group survives the rebuild as its
        ' first entry.
        tempSelectedItem = AssignedToGroup.SelectedItem.Text

        ' The filter slots are Product, Version, Platform and Database in that order; a missing
        ' selection or a value of one space is sent as "".
        If Session("GroupAssignments") = "Enabled" Then
            '--------- for group assignments ---------------
            If Not IsNothing(Product.SelectedItem) AndAlso Product.SelectedItem.Value <> " " Then
                strArray1(0) = Product.SelectedItem.Value
            Else
                strArray1(0) = ""
            End If

            If Not IsNothing(Version.SelectedItem) AndAlso Version.SelectedItem.Value <> " " Then
                strArray1(1) = Version.SelectedItem.Value
            Else
                strArray1(1) = ""
            End If

            If Not IsNothing(Platform.SelectedItem) AndAlso Platform.SelectedItem.Value <> " " Then
                strArray1(2) = Platform.SelectedItem.Value
            Else
                strArray1(2) = ""
            End If

            If Not IsNothing(Database.SelectedItem) AndAlso Database.SelectedItem.Value <> " " Then
                strArray1(3) = Database.SelectedItem.Value
            Else
                strArray1(3) = ""
            End If

            Dim Biz As Object
            Biz = CreateObject("BizClass.NET")

            Dim wdr As DataRow
            ' The module is "Incident" only for exactly "Incident Request"; any other value,
            ' including no value, uses "Change".
            If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then

                ds1 = Biz.getAssignToGroup("Incident", strArray1, _
                 Session("LoginType"), Session("LoginID"), _
                 Session.SessionID)
            Else

                ds1 = Biz.getAssignToGroup("Change", strArray1, _
                                       Session("LoginType"), Session("LoginID"), _
                                       Session.SessionID)
            End If
            ' After the rebuild the order is: index 0 the previous group, index 1 a blank entry,
            ' then one entry per returned group. Example: previous "Network" plus two groups gives
            ' four items.
            AssignedToGroup.Items.Clear()
            AssignedToGroup.Items.Add(tempSelectedItem)
            AssignedToGroup.Items.Add(" ")
            For Each wdr In ds1.Tables(0).Rows
                AssignedToGroup.Items.Add(wdr("GroupName").ToString())
            Next
            ds1.Dispose()
            Biz = Nothing

            Biz = CreateObject("BizClass.NET")

            ' Checks the GroupAssignments mappings against the four selected texts, which are
            ' trimmed and have single quotes doubled so each fits inside its quoted literal,
            ' returning up to 200 rows ordered by GroupName.
            ds1 = Biz.EAGet("GroupAssignments" _
           , "GroupName" _
           , "EAModule = '" & IIf(Session("RecordLockPreDefinedServiceRequestType") = "Incident Request", "Incident", "Change") & "' and AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "' and AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "' and AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "' and AssignDatabase = '" & Trim(Replace(Database.SelectedItem.Text, "'", "''")) & "'" _
         , 200 _
         , "GroupName" _
         , Session("LoginType"), Session("LoginID"), _
         Session.SessionID _
         )
            ' Only a single matching mapping replaces the text at index 0; zero or several matches
            ' leave the previous group there.
            If ds1.Tables(0).Rows.Count = 1 Then
                wdr = ds1.Tables(0).Rows(0)
                AssignedToGroup.Items.Item(0).Text = wdr("GroupName").ToString()
            End If
            ds1.Dispose()
            Biz = Nothing
            ' Three items means previous, blank and exactly one returned group, so that group at
            ' index 2 is selected.
            If AssignedToGroup.Items.Count = 3 Then
                AssignedToGroup.SelectedIndex = 2
            End If

            If Not IsNothing(AssignedToGroup.SelectedItem) Then

                ' Agents are reloaded only when the selected group has non-blank text.
                If Not Trim(AssignedToGroup.SelectedItem.Text) = "" Then
                    Biz = CreateObject("BizClass.NET")

                    ' Joins group members to their group and agent rows, keeping only Available
                    ' agents of the selected group's Value.
                    ds1 = Biz.EAGet _
                                       ("GroupMembers, Groups, Agents" _
                                       , "GroupMembers.AgentID, Agents.AssignedIncidents, Agents.Name" _
                                       , "GroupName='" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "' And Agents.AgentStatus = 'Available' And GroupMembers.GroupID = Groups.GroupID And GroupMembers.AgentID = Agents.AgentID " _
                                       , 200 _
                                       , "GroupMembers.AgentID" _
                                       , Session("LoginType"), Session("LoginID"), _
                                       Session.SessionID _
                                       )
                    ' The current agent is kept unless it is the one-space blank; the list
                    ' restarts with the blank at index 0 and the kept agent at index 1.
                    Dim AssignedToTemp As String
                    If Not (AssignedTo.SelectedItem.Text) = " " Then
                        AssignedToTemp = AssignedTo.SelectedItem.Text
                    Else
                        AssignedToTemp = ""
                    End If
                    AssignedTo.Items.Clear()
                    AssignedTo.Items.Add(" ")
                    If AssignedToTemp <> "" Then
                        AssignedTo.Items.Add(AssignedToTemp)
                    End If

                    ' With no available agents the handler exits here, leaving only the blank and
                    ' any kept agent and skipping the AgentAssignments step below.
                    If ds1.Tables(0).Rows.Count < 1 Then
                        ds1.Dispose()
                        Biz = Nothing
                        Exit Sub
                    End If
                    For Each wdr In ds1.Tables(0).Rows
                        ' Skips the kept agent so it is not listed twice.
                        If Not wdr("AgentID").ToString() = AssignedToTemp Then
                            AssignedTo.Items.Add(wdr("AgentID").ToString())
                        End If
                    Next
                    ds1.Dispose()
                    Biz = Nothing

                End If
            End If
        End If

        ' Two items means the blank plus exactly one agent. Example: nothing kept and one
        ' available agent gives " " and that agent, and index 1 is selected.
        If Session("AgentAssignments") = "Enabled" Then
            If AssignedTo.Items.Count = 2 Then
                AssignedTo.SelectedIndex = 1
            End If
        End If

        Exit Sub
err_err:
    End Sub


    Private Sub Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.SelectedIndexChanged
        ' Unlike the other handlers, errors here are always trapped, whatever Tracing holds.
        On Error GoTo err_err
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The Closed and Resolved texts come from Application entries keyed by the session
        ' language plus " Closed" or " Resolved". An existing resolution date is never
        ' overwritten.
        If Status.SelectedItem.Text = Application.Item(Session("Language") & " Closed") Or _
         Status.SelectedItem.Text = Application.Item(Session("Language") & " Resolved") Then
            If ResolutionDate.Text = "" Then
                If Session("ServerTime") = "Enabled" Then
                    ' With ServerTime enabled the date comes from the business object; otherwise
                    ' it is this web server's Now, converted to text.
                    ResolutionDate.Text = GetServerTime()
                Else
                    ResolutionDate.Text = Now
                End If
            End If
        End If

        If Status.SelectedItem.Text = Application.Item( _
            Session("Language") & " Closed") _
            Or Status.SelectedItem.Text = _
            Application.Item(Session("Language") & " Resolved") Then
            ' Bold is only ever set here; nothing in this handler clears it for other statuses.
            ResolutionDateLabel.Font.Bold = True
            ResolutionLabel.Font.Bold = True
        End If
err_err:
    End Sub

    Public Function GetServerTime() As Date
        ' Here errors jump to err_err only when Tracing is "False". In that case the function
        ' returns this web server's time.
        If Session("Tracing") = "False" Then On Error GoTo err_err

        Dim Biz As Object
        Dim ReturnDate As Date
        ' A new business object is created for each call and released after the read.
        Biz = CreateObject("EasyAccess.biz")

        ReturnDate = Biz.GetServerTime()

        Biz = Nothing

        Return ReturnDate
err_err:
        Return Now

    End Function

#Region " Lock and Unlock Inc "

    ''' <summary>
    ''' Disables the editable fields and the Save, Print and CopyToNew buttons. Remove before Add
    ''' replaces any earlier IncidentLocked entry, leaving "True".
    ''' </summary>
    Public Sub LockIncident()
        FirstName.Enabled = False
        CompanyDropDownList.Enabled = False
        LastName.Enabled = False
        Phone.Enabled = False
        EMail.Enabled = False
        City.Enabled = False
        StartDate.Enabled = False
        ContactID.Enabled = False
        ResolutionDate.Enabled = False
        CauseType.Enabled = False
        Duration.Enabled = False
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
        CauseType.Enabled = False
        Duration.Enabled = False
        Resolution.Enabled = False
        ResolutionDate.Enabled = False
        SaveIncident.Enabled = False
        PrintIncident.Enabled = False
        CopyToNew.Enabled = False
        Session.Remove("IncidentLocked")
        Session.Add("IncidentLocked", "True")

    End Sub

    ''' <summary>
    ''' Mirrors LockIncident, but Print and CopyToNew are enabled only for "Incident Request"; for
    ''' other types they keep whatever state they had. The session flag ends as "False".
    ''' </summary>
    Public Sub UnLockIncident()
        FirstName.Enabled = True
        CompanyDropDownList.Enabled = True
        LastName.Enabled = True
        Phone.Enabled = True
        EMail.Enabled = True
        City.Enabled = True
        StartDate.Enabled = True
        ContactID.Enabled = True
        ResolutionDate.Enabled = True
        CauseType.Enabled = True
        Duration.Enabled = True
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
        CauseType.Enabled = True
        Duration.Enabled = True
        Resolution.Enabled = True
        ResolutionDate.Enabled = True
        SaveIncident.Enabled = True
        If Session("RecordLockPreDefinedServiceRequestType") = "Incident Request" Then
            PrintIncident.Enabled = True
            CopyToNew.Enabled = True
        End If
        Session.Remove("IncidentLocked")
        Session.Add("IncidentLocked", "False")
    End Sub

#End Region

    ''' <summary>
    ''' Contact logins, plain or LDAP, cannot change assignment. Worklogs and attachments need a
    ''' record ID already in the session, so new unsaved requests have them disabled.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo err_err
        Dim rs As New ADODB.Recordset

        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            AssignedTo.Enabled = False
            AssignedToGroup.Enabled = False
        End If

        If Session("RecordLockServiceRequestID") Is Nothing Then
            Worklogs.Enabled = False
            Attach.Enabled = False
        Else
            Worklogs.Enabled = True
            Attach.Enabled = True
        End If
err_err:
    End Function

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo err_err
        ' The session is abandoned before the redirect, so the login page starts without the old
        ' session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")
err_err:
    End Sub

    ''' <summary>
    ''' Looks up the login first in Agents, then in LDAPLogin. It returns False when neither has a
    ''' row, and in Agents when Status is null or "Logged Out". If an error is trapped, the result
    ''' is whatever was assigned so far, False by default.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo err_err
        Dim Login As String
        ' Single quotes are doubled so the ID fits inside the quoted literal in both queries.
        Login = Replace(Session("LoginID"), "'", "''")

        Dim Biz As Object
        Biz = CreateObject("EasyAccess.biz")
        Dim rs As ADODB.Recordset
        rs = Biz.EAGet _
        ("Agents" _
        , "Status" _
        , "AgentID ='" & Login & "'" _
        , 1 _
        , "AgentID Asc" _
     , Session("LoginType") _
        , Session("LoginID") _
        , Session.SessionID _
        )

        If rs.EOF = True Then
            StillLoggedIn = False
            rs.Close()
            Biz = Nothing
            ' The Agents recordset is closed and a fresh business object is used for the LDAPLogin
            ' query.
            Biz = CreateObject("EasyAccess.biz")
            rs = Biz.EAGet _
        ("LDAPLogin" _
        , "Status" _
        , "LDAPLoginID ='" & Login & "'" _
        , 1 _
        , "LDAPLoginID Asc" _
     , Session("LoginType") _
        , Session("LoginID") _
        , Session.SessionID _
        )

            If rs.EOF = True Then
                StillLoggedIn = False
            Else
                ' In this branch a null Status is not treated as logged out, unlike the Agents branch.
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' With at most one row requested, MoveFirst points at that single Agents row.
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If rs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        End If
        ' Reached from both branches, so whichever recordset was last assigned is the one closed.
        rs.Close()
        Biz = Nothing
err_err:

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Both plain and LDAP contact logins go to the contact profile page; every other login
        ' type goes to the general profile page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo err_err
        ' Only an error trapped under Tracing "False" stops this redirect, ending the handler
        ' quietly.
        Response.Redirect("ChangePassword.aspx")
err_err:
    End Sub

End Class
