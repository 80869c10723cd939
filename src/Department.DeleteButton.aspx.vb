Partial Public Class Department
    Inherits System.Web.UI.Page

    Private Sub Asset_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
    End Sub

    ''' <summary>
    ''' First step of a two-step delete. It only validates and switches the buttons into a confirm
    ''' state. Yes_Click does the removal and No_Click restores the buttons.
    ''' </summary>
    Private Sub DeleteDepartment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteDepartment.Click
        ' Any Tracing value other than "False" sets no handler, so errors propagate instead of
        ' appearing as a message box.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' The text is looked up in Application state by the session language plus the English
            ' phrase. It is then sent to the browser as a VBScript MsgBox through the ErrorMessage
            ' label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Department to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Dim allowed As Boolean
        ' Single quotes in the login ID are doubled before it is passed on.
        allowed = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact")
        If allowed = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Department.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Disabling Delete and enabling Yes and No makes the user confirm. The caption becomes the
        ' localized prompt.
        DeleteDepartment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteDepartment.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Err.Description & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        Dim ReturnValue, Criteria, FullPath As String
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Response.Redirect ends the request, so nothing below runs for a timed-out session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim RecordsetCommand As New ADODB.Recordset
        Dim objEasyAccess
        Dim allowed As Boolean
        ' Permission is checked again because Yes is a separate postback from the first click.
        allowed = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact")
        If allowed = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Department.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim DepartmentIDValue As Long
        ' Nothing is changed unless DBID.Text parses as a Long.
        If Not Long.TryParse(DBID.Text, DepartmentIDValue) Then Exit Sub

        objEasyAccess = CreateObject("EasyAccess.biz")
        ' Contacts pointing at this department are detached by setting their department name and
        ' ID to NULL, so they outlive the department row.
        ReturnValue = objEasyAccess.EASQL("Update Contact Set DepartmentName = NULL,  DepartmentID = NULL Where DepartmentID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        Session.Remove("OriginalDepartmentName")

        ' Journal entries, attributes and associations are tied to the department through EAModule
        ' and EAModuleID. They are removed before the department row itself.
        Criteria = "EAModule = 'Department' and EAModuleID = " & DBID.Text
        objEasyAccess = CreateObject("EasyAccess.biz")
        ReturnValue = objEasyAccess.EADelete("JournalEntry", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        Criteria = "EAModule = 'Department' and EAModuleID = " & DBID.Text
        objEasyAccess = CreateObject("EasyAccess.biz")
        ReturnValue = objEasyAccess.EADelete("Attribute", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        ' Associations are matched in both directions, where the department is the owning module
        ' or the associated one. For ID 42, both EAModuleID = 42 and AssociatedEAModuleID = 42
        ' rows go.
        Criteria = "(EAModule = 'Department' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Department' and AssociatedEAModuleID = " & DBID.Text & ")"
        objEasyAccess = CreateObject("EasyAccess.biz")
        ReturnValue = objEasyAccess.EADelete("Association", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        Criteria = "DepartmentID = " & DBID.Text
        objEasyAccess = CreateObject("EasyAccess.biz")
        ReturnValue = objEasyAccess.EADelete("Department", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing


        'Audit
        If Session("Auditing") = "Enabled" Then
            'Create a new audit record
            Dim Fields(255) As Object
            ' Each Fields entry is a "column = value" fragment for EASave. Slots past index 5 stay
            ' Nothing.
            Fields(0) = "ID = " & DBID.Text
            Fields(1) = "AuditField = 'Delete Department'"
            Fields(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Fields(3) = "Action = 'Delete'"
            Fields(4) = "EAModule = 'Department'"
            Dim dtNow As Date = Now
            ' The parts are joined without zero padding. For example, month 3, day 5 at 9:07:03
            ' gives "-3-5 9:7:3" after the year.
            Fields(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            objEasyAccess = CreateObject("EasyAccess.biz")
            ReturnValue = objEasyAccess.EASave("Audit", "AuditID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objEasyAccess = Nothing
        End If

        objEasyAccess = CreateObject("EasyAccess.biz")
        ' Attachment records are deleted from the data store before their files are removed from
        ' disk.
        ReturnValue = objEasyAccess.EADelete("Attachments", "EAModule = 'Department' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing

        ' The folder is AttachmentUNC plus "Department" plus the ID, with a backslash added only
        ' when missing. For example, "Files" and 42 give "Files\Department42", and "Files\" gives
        ' the same.
        FullPath = Session("AttachmentUNC")
        ' From here on, errors are ignored, so a missing folder or file does not stop
        ' ClearDepartment from running.
        On Error Resume Next
        If Right(FullPath, 1) = "\" Then
            FullPath = FullPath & "Department" & DBID.Text
        Else
            FullPath = FullPath & "\" & "Department" & DBID.Text

        End If
        ' Kill empties the folder first because RmDir only removes an empty one. A failure in
        ' either is skipped by Resume Next.
        Kill(FullPath & "\*.*")
        RmDir(FullPath)
        'If we were successful then clear the variables
        ClearDepartment()
        Exit Sub
ErrorHandler:
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Err.Description & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    ''' <summary>
    ''' Cancels the confirmation, restoring the localized Delete caption and disabling Yes and No.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteDepartment.Text = Application.Item(Session("Language") & " Delete")
        DeleteDepartment.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' LDAP logins are checked under a shared role name instead of the individual login ID.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim objEasyAccess
        objEasyAccess = CreateObject("EasyAccess.biz")
        CheckPermissions = objEasyAccess.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasyAccess = Nothing
        Exit Function
' A trapped error falls through to End Function, so the result stays at its default of False and
' permission is denied.
ErrorHandler:

    End Function

    Sub SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Contact logins return before any check, leaving both buttons as they were.
        If Session("LoginType") = "Contact" Then
            Exit Sub
        End If
        Dim allowed As Boolean
        allowed = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact")
        If allowed = False Then
            SaveDepartment.Enabled = False
        End If
        allowed = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact")
        If allowed = False Then
            DeleteDepartment.Enabled = False
        End If

        ' Modify is checked last and can enable Save again even when Create was refused.
        allowed = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact")
        If allowed = True Then
            SaveDepartment.Enabled = True
        End If

        Exit Sub
ErrorHandler:
    End Sub

    Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Clicking the column already sorted flips the order between Desc and Asc. A new column
        ' keeps the previous order value.
        If Session("DepartmentSearchSortColumn") = e.SortExpression Then
            If Session("DepartmentSearchSortOrder") = "Desc" Then
                Session.Remove("DepartmentSearchSortOrder")
                Session.Add("DepartmentSearchSortOrder", "Asc")
            Else
                Session.Remove("DepartmentSearchSortOrder")
                Session.Add("DepartmentSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("DepartmentSearchSortColumn")
        Session.Add("DepartmentSearchSortColumn", e.SortExpression)
        ' The number is removed first, so an expression other than C1 to C5 leaves none set. C1 to
        ' C5 map to 0 to 4, e.g. "C3" gives 2.
        Session.Remove("DepartmentSearchSortColumnNumber")
        If Session("DepartmentSearchSortColumn") = "C1" Then
            Session.Add("DepartmentSearchSortColumnNumber", 0)
        End If
        If Session("DepartmentSearchSortColumn") = "C2" Then
            Session.Add("DepartmentSearchSortColumnNumber", 1)
        End If
        If Session("DepartmentSearchSortColumn") = "C3" Then
            Session.Add("DepartmentSearchSortColumnNumber", 2)
        End If
        If Session("DepartmentSearchSortColumn") = "C4" Then
            Session.Add("DepartmentSearchSortColumnNumber", 3)
        End If
        If Session("DepartmentSearchSortColumn") = "C5" Then
            Session.Add("DepartmentSearchSortColumnNumber", 4)
        End If
        ' The highlighted row is dropped because the rows change position after sorting.
        Session.Remove("HighlightedDepartmentDatagridID")
        BindData(Session("DepartmentDatagridType"))
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The page index is stored in the session so later rebinds return to the same page.
        Session.Remove("DepartmentPageIndex")
        Session.Add("DepartmentPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedDepartmentDatagridID")
        BindData(Session("DepartmentDatagridType"))

        Exit Sub
ErrorHandler:
    End Sub

End Class
