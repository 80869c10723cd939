' Code-behind for deleting a business unit through a two-step confirm: the Delete button turns
' into an "Are you sure?" prompt with Yes and No buttons, and only Yes does the removal. Yes_Click
' first clears the business unit from the Site, Organization, Department and Contact rows that
' point to it. It then removes its journal entries, attributes, associations and record, writes an
' optional audit row and deletes its attachment folder. Every database step goes through a newly
' created business object, and CheckPermissions gates both the prompt and the deletion. When the
' session's Tracing value is "False", an error jumps to the empty ErrorHandler label, so the
' method ends with nothing shown to the user.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class BusinessUnit
    Inherits System.Web.UI.Page

    'Function: DeleteBusinessUnit_Click
    'Purpose:  Changes the Delete button to an Are you sure displaying yes and no
    'Arguments: sender, a System Object as Object.  e, a System Event Args object as System.EventArgs
    'Returns: Nothing

    Private Sub DeleteBusinessUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBusinessUnit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A business unit must be loaded into DBID first; otherwise a client-side VBScript MsgBox
        ' is written into ErrorMessage and the buttons stay as they are.
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "Please select a Business Unit to delete.  ") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The login ID has its single quotes doubled before the check, and the check is for the
        ' Delete permission on the "Contact" module.
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "You do not have permission to delete a Business Unit  ") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The label text is looked up in Application state under the session language followed by
        ' the key, which starts with a space. No_Click reverses this state.
        DeleteBusinessUnit.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteBusinessUnit.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Runs as its own postback, so login and permission are checked again rather than relying on
    ''' the earlier prompt.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'Check for the session to determine if the user is LoggedIn.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim BusinessUnitRecordset As New ADODB.Recordset
        Dim Path As String
        Dim SQLStatement, CriteriaString As String
        Dim CriteriaArray() As Object
        Dim ClientBusinessObject As Object

        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & "You do not have permission to delete a Business Unit  ") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim BusinessUnitID As Long
        ' DBID's text must parse as a Long, or nothing is deleted; the text itself is still what
        ' gets concatenated into every statement below.
        If Not Long.TryParse(DBID.Text, BusinessUnitID) Then
            Exit Sub
        End If

        ClientBusinessObject = CreateObject("EasyAccess.biz")

        ' References are cleared in the four tables that point to the business unit before the
        ' business unit record is removed further down. Each call uses a fresh business object
        ' that is released right after.
        SQLStatement = ClientBusinessObject.EASQL("Update Site Set BusinessUnitName = NULL, BusinessUnitID = NULL Where BusinessUnitID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EASQL("Update Organization Set BusinessUnitName = NULL, BusinessUnitID = NULL Where BusinessUnitID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EASQL("Update Department Set BusinessUnitName = NULL, BusinessUnitID = NULL Where BusinessUnitID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing


        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EASQL("Update Contact Set BusinessUnitName = NULL, BusinessUnitID = NULL Where BusinessUnitID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        Session.Remove("OriginalBusinessUnitName")

        ' The journal, attribute and association rows are matched by module name 'BusinessUnit'
        ' plus this ID.
        CriteriaString = "EAModule = 'BusinessUnit' and EAModuleID = " & DBID.Text
        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EADelete("JournalEntry", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        'Delete Attributes

        CriteriaString = "EAModule = 'BusinessUnit' and EAModuleID = " & DBID.Text
        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EADelete("Attribute", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        'Delete Associations
        CriteriaString = "(EAModule = 'BusinessUnit' and EAModuleID = " & DBID.Text & ") or " & _
                         "(AssociatedEAModule = 'BusinessUnit' and AssociatedEAModuleID = " & DBID.Text & ")"
        ' Associations are matched in both directions, where this unit is either the owner or the
        ' associated module.
        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EADelete("Association", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        'Delete BusinessUnit Record
        CriteriaString = "BusinessUnitID = " & DBID.Text
        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EADelete("BusinessUnit", CriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        If Session("Auditing") = "Enabled" Then
            ' Gives slots 0 to 255, of which only 0 to 5 are filled.
            ReDim CriteriaArray(255)
            CriteriaArray(0) = "ID = " & DBID.Text
            CriteriaArray(1) = "AuditField = 'Delete Business Unit'"
            CriteriaArray(2) = "AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") & "'"
            CriteriaArray(3) = "Action = 'Delete'"
            CriteriaArray(4) = "EAModule = 'Business Unit'"
            Dim dtNow As Date = Now()
            ' Parts are not zero-padded, so a time of 9 hours, 5 minutes and 7 seconds is written
            ' as "9:5:7".
            CriteriaArray(5) = "AuditDate = '" & CStr(DateAndTime.Year(dtNow)) & "-" & CStr(DateAndTime.Month(dtNow)) & "-" & CStr(DateAndTime.Day(dtNow)) & " " & CStr(DateAndTime.Hour(dtNow)) & ":" & CStr(DateAndTime.Minute(dtNow)) & ":" & CStr(DateAndTime.Second(dtNow)) & "'"

            ClientBusinessObject = CreateObject("EasyAccess.biz")
            SQLStatement = ClientBusinessObject.EASave("Audit", "AuditID", CriteriaArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            ClientBusinessObject = Nothing

        End If
        'Delete Attachments
        ClientBusinessObject = CreateObject("EasyAccess.biz")
        SQLStatement = ClientBusinessObject.EADelete("Attachments", "EAModule = 'BusinessUnit' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing

        Path = CStr(Session.Item("AttachmentUNC"))

        ' From here on every error is skipped, including in ClearBusinessUnit and the redirect,
        ' because this replaces the earlier handler.
        On Error Resume Next 'Set in case the file was already deleted.
        ' Only one backslash is added between the share and the folder name: with DBID "42", both
        ' "Files\" and "Files" become "Files\BusinessUnit42".
        If Microsoft.VisualBasic.Right(Path, 1) = "\" Then
            Path = Path & "BusinessUnit" & DBID.Text
        Else
            Path = Path & "\BusinessUnit" & DBID.Text
        End If
        ' Kill removes the files in the folder first, because RmDir only succeeds on an empty
        ' folder.
        Kill(Path & "\*.*")
        RmDir(Path)

        ClearBusinessUnit()
        Response.Redirect("BusinessUnit.aspx")

        Exit Sub

ErrorHandler:
    End Sub
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler


        ' Restores the Delete button and disables Yes and No, returning to the state before
        ' DeleteBusinessUnit_Click.
        DeleteBusinessUnit.Text = Application.Item(Session("Language") & " Delete")
        DeleteBusinessUnit.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub


ErrorHandler:
    End Sub

    'Function: CheckPermissions
    'Purpose:  Determines if the active agent has access to this function
    'Arguments: AgentID as String, PermissionType as String, EAModule as String, all required values for the biz
    'Returns:  Boolean

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        ' If the business object fails while tracing is off, the function returns its default
        ' False, so callers treat an error as no permission.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim ClientBusinessObject As Object
        ' For the LDAP login types the login type itself is sent as the agent ID, so the
        ' permission is judged for that type rather than for the individual login.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        ClientBusinessObject = CreateObject("EasyAccess.biz")


        CheckPermissions = ClientBusinessObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ClientBusinessObject = Nothing


        Exit Function

ErrorHandler:


    End Function
End Class
