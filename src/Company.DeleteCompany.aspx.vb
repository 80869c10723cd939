' Deletes a company through a two-step confirmation. The Delete button first checks that a company
' is selected and that the user has permission, then enables Yes and No. Yes checks permission
' again and clears the company link from business units, sites, organizations, departments and
' contacts. It then deletes the company's journal entries, attributes, associations, company row
' and attachment records, optionally writes an audit row, and removes the company's attachment
' folder from disk. All handlers read login, language, tracing and path settings from Session, and
' every data call goes through a late-bound COM object created by ProgID.
Imports ADODB
Partial Class Company
    Inherits System.Web.UI.Page

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Asset.aspx")
    End Sub

    Private Sub DeleteCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCompany.Click
        ' When Session Tracing is "False", any runtime error jumps to PROC_ERR and the handler
        ' exits silently; in other tracing modes errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' Message text comes from Application using a language-prefixed key; for a Language of
            ' "EN" the key is "EN Please select a Company to delete". It is written into the label
            ' as a client-side VBScript MsgBox.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Company to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Delete rights are checked against the "Contact" module, with single quotes in the login
        ' ID doubled first.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Company") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The first click only arms the confirmation by relabelling and disabling this button and
        ' enabling Yes and No; no data changes until Yes is clicked.
        DeleteCompany.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteCompany.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
PROC_ERR:
        Exit Sub
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        Dim smgResponse, strFolder, Querystring As String
        Dim EAObject, SQLObject As Object
        Dim AuditArray() As Object
        Dim objCompanyAttachments As New Recordset

        ' Permission is checked again because the Yes postback arrives separately from the first
        ' click.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Company") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' A non-numeric ID stops the handler before any query, because DBID.Text is concatenated
        ' directly into every filter below.
        If Not IsNumeric(DBID.Text) Then Exit Sub

        ' Linked rows in these five tables are kept, and only their company columns are set to
        ' NULL. Each step creates and releases its own object, and smgResponse is overwritten
        ' without being checked.
        SQLObject = CreateObject("EasyAccess.biz")
        smgResponse = SQLObject.EASQL("Update BusinessUnit Set CompanyName = NULL, CompanyID = NULL " & _
                                            "Where CompanyID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        SQLObject = Nothing

        SQLObject = CreateObject("EasyAccess.biz")
        smgResponse = SQLObject.EASQL("Update Site Set CompanyName =  NULL, CompanyID = NULL " & _
                                            "Where CompanyID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        SQLObject = Nothing

        SQLObject = CreateObject("EasyAccess.biz")
        smgResponse = SQLObject.EASQL("Update Organization Set CompanyName =  NULL, CompanyID = NULL " & _
                                            "Where CompanyID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        SQLObject = Nothing

        SQLObject = CreateObject("EasyAccess.biz")
        smgResponse = SQLObject.EASQL("Update Department Set CompanyName =  NULL, CompanyID = NULL " & _
                                            "Where CompanyID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        SQLObject = Nothing

        SQLObject = CreateObject("EasyAccess.biz")
        smgResponse = SQLObject.EASQL("Update Contact Set CompanyName =  NULL, CompanyID = NULL " & _
                                            "Where CompanyID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        SQLObject = Nothing
        Session.Remove("OriginalCompanyName")

        'Delete Journal Entries
        Querystring = "EAModule = 'Company' and EAModuleID = " & DBID.Text
        EAObject = CreateObject("EasyAccess.biz")
        smgResponse = EAObject.EADelete("JournalEntry", Querystring, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing

        'Delete Attributes
        Querystring = "EAModule = 'Company' and EAModuleID = " & DBID.Text
        EAObject = CreateObject("EasyAccess.biz")
        smgResponse = EAObject.EADelete("Attribute", Querystring, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing

        'Delete Associations
        Querystring = "(EAModule = 'Company' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Company' and AssociatedEAModuleID = " & DBID.Text & ")"
        EAObject = CreateObject("EasyAccess.biz")
        smgResponse = EAObject.EADelete("Association", Querystring, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing

        ' The company row is deleted after the records that point to it.
        Querystring = "CompanyID = " & DBID.Text
        EAObject = CreateObject("EasyAccess.biz")
        smgResponse = EAObject.EADelete("Company", Querystring, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing

        'Delete Attachments            
        EAObject = CreateObject("EasyAccess.biz")
        smgResponse = EAObject.EADelete("Attachments", "EAModule = 'Company' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing

        If Session("Auditing") = "Enabled" Then
            ' The array has 256 slots, but only the first six are filled and the rest stay
            ' Nothing.
            ReDim AuditArray(0 To 255)
            AuditArray(0) = "ID = " & DBID.Text
            AuditArray(1) = "AuditField = 'Delete Company'"
            AuditArray(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditArray(3) = "Action = 'Delete'"
            AuditArray(4) = "EAModule = 'Company'"
            Dim dtNow As Date = Now()
            ' Date parts are not zero-padded, so month 3, day 5 and time 9:07:03 become "-3-5
            ' 9:7:3".
            AuditArray(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            EAObject = CreateObject("EasyAccess.biz")
            smgResponse = EAObject.EASave("Audit", "AuditID", AuditArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
            EAObject = Nothing
        End If
        'Delete Attachemnts
        strFolder = Session.Item("AttachmentUNC")
        ' From here errors are ignored, so a missing folder or locked file does not stop
        ' ClearCompany from running.
        On Error Resume Next
        ' This avoids a doubled separator; both "X:\Att\" and "X:\Att" with ID 42 give
        ' "X:\Att\Company42".
        If Right(strFolder, 1) = "\" Then
            strFolder = strFolder & "Company" & DBID.Text
        Else
            strFolder = strFolder & "\Company" & DBID.Text
        End If
        ' The files are removed first because RmDir only removes an empty folder.
        Kill(strFolder & "\*.*")
        RmDir(strFolder)
        ClearCompany()
PROC_ERR:
        Exit Sub
    End Sub
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        ' Cancelling restores the localized Delete label and disarms the confirmation buttons.
        DeleteCompany.Text = Application.Item(Session("Language") & " Delete")
        DeleteCompany.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR
        ' LDAP logins replace the agent ID with the login type, so every LDAP agent, or every LDAP
        ' contact, is checked under the same identity.
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"
        Dim EAObject As Object = CreateObject("EasyAccess.biz")
        ' If the call fails while errors are being trapped, the function returns False, the
        ' default for Boolean, and so denies permission.
        CheckPermissions = EAObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAObject = Nothing
PROC_ERR:
        Exit Function
    End Function
End Class
