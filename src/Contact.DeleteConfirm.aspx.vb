' Handles the confirm-delete step of the contact page, plus permission checks and grid sorting and
' paging. Yes_Click checks delete permission, then removes the contact's journal entries,
' attributes, associations, attachment records and attachment folder, adds an optional audit row,
' and finally deletes the contact itself. Each step creates its own late-bound COM business object
' and releases it. No_Click puts the Delete button back. Yes_Click and SetLoginView both use
' CheckPermissions. The sort and paging handlers keep their state in session keys and rebind the
' grid using the grid type stored in session.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Web.UI.WebControls
Partial Class Contact
    Inherits System.Web.UI.Page

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        ' When the session's Tracing value is "False", any runtime error jumps to the ErrorHandler
        ' label at the end, so the sub ends quietly with whatever steps already ran left done.
        ' Otherwise errors surface normally.
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim App As Object
        Dim UrlPath As String
        Dim ContactID As String
        Dim deleteResult As Object
        Dim AttachmentServer As Object
        Dim strCriteria As String
        Dim rsTemp As New ADODB.Recordset
        ' Single quotes in the login ID are doubled before it is passed to the permission check.
        If CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ' The refusal is written into ErrorMessage as a client-side VBScript MsgBox. Its text
            ' is looked up in Application state by the session language prefix plus the English
            ' text.
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox  " & Chr(34) & " " & Application.Item(Session.Item("Language") & " You do not have permission to Delete a Contact.") & " " & Chr(34) & ", vbInformation, " & Chr(34) & Session.Item("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        ' A non-numeric DBID such as "abc" exits here, before the value is pasted into any
        ' criteria string.
        If DBID.Text <> "" AndAlso Not IsNumeric(DBID.Text) Then
            Exit Sub
        End If
        ' Rows that belong to the contact are removed first. The contact record itself is deleted
        ' last.
        strCriteria = "EAModule = 'Contact' and EAModuleID = " & DBID.Text
        App = CreateObject("EasyAccess.biz")
        deleteResult = App.EADelete("JournalEntry", strCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        App = Nothing
        strCriteria = "EAModule = 'Contact' and EAModuleID = " & DBID.Text
        App = CreateObject("EasyAccess.biz")
        deleteResult = App.EADelete("Attribute", strCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        App = Nothing
        ' This matches rows owned by this record and also rows that point at it under
        ' AssociatedEAModule 'Contact'.
        strCriteria = "(EAModule = 'Contact' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Contact' and AssociatedEAModuleID = " & DBID.Text & ")"
        App = CreateObject("EasyAccess.biz")
        deleteResult = App.EADelete("Association", strCriteria, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        App = Nothing

        ' An audit row is saved only when the session's Auditing value is exactly "Enabled". Only
        ' the first six of the 256 parameter slots are filled.
        If Session.Item("Auditing") = "Enabled" Then
            Dim sqlParam(255) As Object
            sqlParam(0) = "ID = " & DBID.Text
            sqlParam(1) = "AuditField = 'Delete Contact'"
            sqlParam(2) = "AgentID = '" & Replace(Session.Item("LoginID"), "'", "''") & "'"
            sqlParam(3) = "Action = 'Delete'"
            sqlParam(4) = "EAModule = 'Contact'"
            Dim dtNow As Date = Now
            ' Date parts are joined without zero padding, so 9:07:04 becomes "9:7:4".
            sqlParam(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            App = CreateObject("EasyAccess.biz")
            deleteResult = App.EASave("Audit", "AuditID", sqlParam, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            App = Nothing
        End If

        App = CreateObject("EasyAccess.biz")
        deleteResult = App.EADelete("Attachments", "EAModule = 'Contact' And EAModuleID = " & DBID.Text, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        App = Nothing

        UrlPath = Session.Item("AttachmentUNC")
        ' While the folder is removed errors are skipped, so a missing or locked attachment folder
        ' does not stop the contact itself from being deleted.
        On Error Resume Next
        ' This avoids a doubled separator; "X:\Att\" and "X:\Att" both give "X:\Att\Contact12" for
        ' DBID 12.
        If Right(UrlPath, 1) = "\" Then
            UrlPath = UrlPath & "Contact" & DBID.Text
        Else
            UrlPath = UrlPath & "\" & "Contact" & DBID.Text
        End If
        Kill(UrlPath & "\*.*")
        RmDir(UrlPath)
        ' Resetting error handling ends the Resume Next span, and the next line restores the jump
        ' to ErrorHandler for the final delete.
        On Error GoTo 0
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The contact itself is deleted by the value of the ContactID text box, not by DBID.
        ContactID = Me.ContactID.Text
        AttachmentServer = CreateObject("EasyAccess.biz")
        deleteResult = AttachmentServer.deleteContact(ContactID, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        AttachmentServer = Nothing
        ClearContact()
ErrorHandler:
    End Sub
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click


        ' Restores the Delete button's localized caption and turns off the confirmation buttons,
        ' undoing the confirm state.
        DeleteContactButton.Text = Application.Item(Session.Item("Language") & " Delete")
        DeleteContactButton.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub
    ''' <summary>
    ''' Asks the COM business object whether the agent holds PermissionType on EAModule. If an error
    ''' is trapped before the result is assigned, the function returns the Boolean default, False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' For the two LDAP login types, the login type string is sent in place of the agent ID.
        If Session.Item("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session.Item("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim App As Object
        Dim PT As Boolean

        App = CreateObject("EasyAccess.biz")
        PT = App.CheckPermissions(AgentID, PermissionType, EAModule, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        App = Nothing

        CheckPermissions = PT
ErrorHandler:
    End Function
    ''' <summary>
    ''' Runs three separate permission checks and enables or disables the Save and Delete buttons.
    ''' Buttons are only ever disabled here when the permission is missing, never enabled.
    ''' </summary>
    Function SetLoginView()
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim CreatePermission, ModifyPermission, DeletePermission As Boolean
        CreatePermission = CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Create", "Contact")
        If CreatePermission = False Then
            SaveContactButton.Enabled = False
        End If
        DeletePermission = CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Delete", "Contact")
        If DeletePermission = False Then
            DeleteContactButton.Enabled = False
        End If
        ' Modify runs after Create, so it can override it. With Create false and Modify true, Save
        ' ends up enabled.
        ModifyPermission = CheckPermissions(Replace(Session.Item("LoginID"), "'", "''"), "Modify", "Contact")
        If ModifyPermission = True Then
            SaveContactButton.Enabled = True
        End If
ErrorHandler:
    End Function

    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Clicking the current sort column again toggles the order: "Desc" becomes "Asc", and
        ' anything else, including no value, becomes "Desc". Choosing a new column keeps the
        ' existing order.
        If Session.Item("ContactSearchSortColumn") = e.SortExpression Then
            If Session.Item("ContactSearchSortOrder") = "Desc" Then
                Session.Remove("ContactSearchSortOrder")
                Session.Add("ContactSearchSortOrder", "Asc")
            Else
                Session.Remove("ContactSearchSortOrder")
                Session.Add("ContactSearchSortOrder", "Desc")
            End If
        End If
        Session.Remove("ContactSearchSortColumn")
        Session.Add("ContactSearchSortColumn", e.SortExpression)
        Session.Remove("ContactSearchSortColumnNumber")
        ' Only sort expressions C1 to C5 map to column numbers 1 to 5. Any other expression leaves
        ' no column number in session.
        If Session.Item("ContactSearchSortColumn") = "C1" Then
            Session.Add("ContactSearchSortColumnNumber", 1)
        End If
        If Session.Item("ContactSearchSortColumn") = "C2" Then
            Session.Add("ContactSearchSortColumnNumber", 2)
        End If
        If Session.Item("ContactSearchSortColumn") = "C3" Then
            Session.Add("ContactSearchSortColumnNumber", 3)
        End If
        If Session.Item("ContactSearchSortColumn") = "C4" Then
            Session.Add("ContactSearchSortColumnNumber", 4)
        End If
        If Session.Item("ContactSearchSortColumn") = "C5" Then
            Session.Add("ContactSearchSortColumnNumber", 5)
        End If

        'Need to remove the highlighting so the user isnt confused when the list resorts
        'You see what looks like a highlighted row but its actually something that happened before.
        Session.Remove("HighlightedContactDatagridID")

        BindData(Session.Item("ContactDatagridType"))
ErrorHandler:
    End Sub
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session.Item("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' The new page index is also stored in session so it can be restored later.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ContactPageIndex")
        Session.Add("ContactPageIndex", DataGrid1.CurrentPageIndex)

        'Need to remove the highlighting so the user isnt confused when the list resorts
        'You see what looks like a highlighted row but its actually something that happened before.
        Session.Remove("HighlightedContactDatagridID")

        BindData(Session.Item("ContactDatagridType"))
ErrorHandler:
    End Sub
End Class
