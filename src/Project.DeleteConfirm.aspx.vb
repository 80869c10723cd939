Imports System.Web.UI


Partial Class Project
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' First step of a two-step delete. It checks the session, the Delete permission and that a
    ''' project is loaded, then swaps the Delete button for the Yes and No pair. Nothing is deleted
    ''' until Yes_Click runs.
    ''' </summary>
    Private Sub DeleteAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' When Tracing is "False", runtime errors jump to DeleteAsset_Err. Otherwise they are
        ' raised normally.
        If Session("Tracing") = "False" Then
            On Error GoTo DeleteAsset_Err
        End If
        ' Response.Redirect ends the request, so a timed-out session never reaches the permission
        ' check.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The Delete right on the Project module is checked before anything else. Without it, the
        ' method writes a browser message and returns, leaving the buttons as they were.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Project") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                                Application.Item(Session("Language") & _
                                " You do not have permission to Delete a Project.") & _
                                " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' DBID holds the loaded project's ID and is empty until a record is loaded, so an empty
        ' value means there is nothing to delete.
        If DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                                Application.Item(Session("Language") & _
                                " Please select a Project to delete.") & _
                                " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Confirmation state: Delete is disabled and Yes and No are enabled. No_Click reverses
        ' this, and Yes_Click carries out the delete.
        Delete.Text = Application.Item(Session("Language") & " Are you sure?")
        Delete.Enabled = False
        No.Enabled = True
        Yes.Enabled = True

        Exit Sub

' Here the translation key is the language name alone, and the English text and error description
' are appended after the looked-up value.
DeleteAsset_Err:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                                Application.Item(Session("Language")) & _
                                " An unexpected event has occurred." & _
                                " Error Description: " & Err.Description & _
                                " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by putting the Delete button back and disabling Yes and No. No data
    ''' is touched.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo No_Err
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Delete.Text = Application.Item(Session("Language") & " Delete")
        Delete.Enabled = True
        No.Enabled = False
        Yes.Enabled = False
        Exit Sub

No_Err:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                                Application.Item(Session("Language")) & _
                                " An unexpected event has occurred." & _
                                " Error Description: " & Err.Description & _
                                " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

    ''' <summary>
    ''' Carries out the confirmed delete. It removes the project row, then rows in each related
    ''' table, associations in both directions, matching categorizations, attachment rows and the
    ''' project's attachment folder. It then optionally writes an audit row, clears the form and
    ''' stamps the application-wide project timestamp.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        Dim DBCommand As String
        Dim sDBCommand As String
        Dim Temp As String
        Dim obj As Object
        If Session("Tracing") = "False" Then
            On Error GoTo Yes_Err
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' A non-numeric DBID returns silently. This guarantees the unquoted number placed in the
        ' filters is numeric, for example DBID "12" gives "ProjectID = 12".
        If Not IsNumeric(DBID.Text) Then Exit Sub
        DBCommand = "ProjectID = " & Trim(DBID.Text)
        ' A new business object is created for each delete and released right after it.
        obj = CreateObject("EasyAccess.biz")
        Temp = obj.EADelete("Project", DBCommand, Session( _
                            "LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing


        ' Delete all related records.

        obj = CreateObject("EasyAccess.biz")
        ' The related tables share the same ProjectID filter as the project row.
        Temp = obj.EADelete("ProjectResource", DBCommand, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        Temp = obj.EADelete("ProjectPhase", DBCommand, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        Temp = obj.EADelete("ProjectItem", DBCommand, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        ' Dependencies are matched by module name and module ID rather than by a ProjectID column.
        Temp = obj.EADelete("Dependency", "EAModule = 'Project' and EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        obj = CreateObject("EasyAccess.biz")
        Temp = obj.EADelete("ProjectWorklog", DBCommand, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing


        ' Associations are removed whichever side the project is on. For DBID 12 the filter is
        ' "(EAModule = 'Project' and EAModuleID = 12) or (AssociatedEAModule = 'Project' and
        ' AssociatedEAModuleID = 12)".
        DBCommand = "(EAModule = 'Project' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & DBID.Text & ")"
        obj = CreateObject("EasyAccess.biz")
        Temp = obj.EADelete("Association", DBCommand, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing


        ' Builds the categorization filter from all four tiers. A blank or missing level matches
        ' an empty string instead of being left out. For example, Tier1 "App", Tier2 "2.0", no
        ' Tier3 item and a blank Tier4 give "Product = 'App' And Version = '2.0' And Platform = ''
        ' And DB = ''".
        If Trim(Tier1.Text) <> "" Then DBCommand = "Product = '" & Replace(Tier1.Text, "'", "''") & "'" Else DBCommand = "Product = ''"
        ' SelectedItem is Nothing when the list has no items.
        If Not IsNothing(Tier2.SelectedItem) Then
            If Trim(Tier2.SelectedItem.Text) <> "" Then
                DBCommand = DBCommand & " And Version = '" & Replace(Tier2.SelectedItem.Text, "'", "''") & "'"
            Else
                DBCommand = DBCommand & " And Version = ''"
            End If
        Else
            DBCommand = DBCommand & " And Version = ''"
        End If

        If Not IsNothing(Tier3.SelectedItem) Then
            If Trim(Tier3.SelectedItem.Text) <> "" Then
                DBCommand = DBCommand & " And Platform = '" & Replace(Tier3.SelectedItem.Text, "'", "''") & "'"
            Else
                DBCommand = DBCommand & " And Platform = ''"
            End If
        Else
            DBCommand = DBCommand & " And Platform = ''"
        End If

        If Not IsNothing(Tier4.SelectedItem) Then
            If Trim(Tier4.SelectedItem.Text) <> "" Then
                DBCommand = DBCommand & " And DB = '" & Replace(Tier4.SelectedItem.Text, "'", "''") & "'"
            Else
                DBCommand = DBCommand & " And DB = ''"
            End If
        Else
            DBCommand = DBCommand & " And DB = ''"
        End If

        obj = CreateObject("EasyAccess.biz")
        Temp = obj.EADelete("Categorizations", DBCommand, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        ' Delete all Attachments that are directly linked to Project
        obj = CreateObject("EasyAccess.biz")
        ' Attachment rows are matched by module name and ID.
        Temp = obj.EADelete("Attachments", "EAModule = 'Project' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        ' this only makes the attachments invisible in EA, it doesn't delete them from disk

        sDBCommand = Session("AttachmentUNC")
        ' From here on, errors are ignored instead of reaching Yes_Err, so a missing folder or
        ' file does not stop the method. This also covers the audit save below.
        On Error Resume Next
        ' A backslash is added only if AttachmentUNC lacks one. For example, "D:\Files" and ID 12
        ' give "D:\Files\Project12".
        If Right(sDBCommand, 1) = "\" Then
            sDBCommand = sDBCommand & "Project" & DBID.Text
        Else
            sDBCommand = sDBCommand & "\" & "Project" & DBID.Text
        End If
        ' Files are removed first because RmDir only removes an empty folder.
        Kill(sDBCommand & "\*.*")
        RmDir(sDBCommand)

        ' An audit row is written only when the session's Auditing value is "Enabled".
        If Session("Auditing") = "Enabled" Then

            ' The array has 256 slots. Only the first six are filled, and the rest stay Nothing.
            Dim oStringArray(255) As Object

            oStringArray(0) = "ID = " & DBID.Text
            oStringArray(1) = "AuditField = 'Delete Project'"
            oStringArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            oStringArray(3) = "Action = 'Delete'"
            oStringArray(4) = "EAModule = 'Project'"
            Dim dtNow As Date = Now()
            ' The parts are joined without zero padding. For example, hour 9, minute 7 and second
            ' 3 give "9:7:3".
            oStringArray(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            obj = CreateObject("EasyAccess.biz")

            Temp = obj.EASave("Audit", "AuditID", oStringArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

        End If

        ' After the delete, the form is cleared and the saved search-grid page is dropped.
        ClearProject()
        Session.Remove("ProjectSearchDatagridPage")
        ' The lock keeps the timestamp and the submitter's session ID from being written apart by
        ' concurrent requests.
        Application.Lock()
        Application("ProjectDBTimestamp") = Now
        Application("ProjectSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()
        Exit Sub

Yes_Err:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & _
                                Application.Item(Session("Language")) & _
                                " An unexpected event has occurred." & _
                                " Error Description: " & Err.Description & _
                                " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub


    ''' <summary>
    ''' Enables or disables the Search, Save and Delete buttons from the user's Project permissions.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo SetLoginView_Exit
        End If

        If Session("LoginType") = "Contact" Then

        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Project") Then
            SearchButton.Enabled = False
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Project") Then
            Save.Enabled = False
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Project") Then
            Delete.Enabled = False
        End If

        ' The Modify check comes after Create, so the Modify right alone re-enables Save.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") Then
            Save.Enabled = True
        End If

' Reached both by a trapped error and by normal fall-through, and in both cases the method simply
' ends.
SetLoginView_Exit:
    End Function

End Class
