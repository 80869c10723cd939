' Deletes a site in two steps on this page. The first click checks that a site is selected and
' that deletion is allowed, then disables the Delete button and enables Yes and No. Yes clears the
' site from Organization, Department and Contact rows and removes its journal entries, attributes,
' associations, site row and attachments. It may write an audit record, then removes the
' attachment folder and calls ClearSite. No restores the Delete button. Each database step creates
' and releases its own business COM object, and when Session("Tracing") is "False" any error jumps
' to EndProc and skips the remaining steps.
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports Microsoft.VisualBasic

Partial Public Class Site
    Inherits System.Web.UI.Page

    Private Sub DeleteOffice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteOffice.Click
        ' With tracing on, no handler is set, so errors are raised rather than silently ending the
        ' click.
        If Session("Tracing") = "False" Then On Error GoTo EndProc
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Site to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo EndProc
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Site") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo EndProc
        End If

        ' Text lookups use the session language followed by the English phrase as the application
        ' key.
        DeleteOffice.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteOffice.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

EndProc:
    End Sub

    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo EndProc
        Dim IsError As String
        Dim SQLTemp As String
        Dim objTemp
        Dim objAudit
        Dim objRs As New ADODB.RecordSet
        Dim AuditEntry(255)
        Dim AttachmentUNC As String

        ' Permission is checked again because the Yes click is handled on its own postback,
        ' independent of the first step.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete a Site") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            GoTo EndProc
        End If

        ' A non-numeric id ends the click with no message. This matters because the id is
        ' concatenated directly into every filter below.
        If Not IsNumeric(DBID.Text) Then GoTo EndProc

        objTemp = CreateObject("EasyAccess.biz")
        ' Site references are cleared before the Site row is deleted, so no Organization,
        ' Department or Contact row keeps this SiteID or SiteName afterwards.
        IsError = objTemp.EASQL("Update Organization Set SiteName = NULL, SiteID = NULL Where SiteID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing
        objTemp = CreateObject("EasyAccess.biz")
        IsError = objTemp.EASQL("Update Department Set SiteName = NULL, SiteID = NULL Where SiteID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing
        objTemp = CreateObject("EasyAccess.biz")
        IsError = objTemp.EASQL("Update Contact Set SiteName = NULL, SiteID = NULL Where SiteID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing

        Session.Remove("OriginalOrganizationName")

        SQLTemp = "EAModule = 'Site' and EAModuleID = " & DBID.Text
        objTemp = CreateObject("EasyAccess.biz")
        IsError = objTemp.EADelete("JournalEntry", SQLTemp, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing

        SQLTemp = "EAModule = 'Site' and EAModuleID = " & DBID.Text
        objTemp = CreateObject("EasyAccess.biz")
        IsError = objTemp.EADelete("Attribute", SQLTemp, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing

        ' Rows where the site is the associated side are matched under the module name 'Site'.
        SQLTemp = "(EAModule = 'Site' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Site' and AssociatedEAModuleID = " & DBID.Text & ")"
        objTemp = CreateObject("EasyAccess.biz")
        IsError = objTemp.EADelete("Association", SQLTemp, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing

        SQLTemp = "SiteID = " & DBID.Text
        objTemp = CreateObject("EasyAccess.biz")
        IsError = objTemp.EADelete("Site", SQLTemp, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing

        ' Auditing runs only when the session flag is exactly "Enabled".
        If Session("Auditing") = "Enabled" Then
            AuditEntry(0) = "ID = " & DBID.Text
            AuditEntry(1) = "AuditField = 'Delete Site'"
            AuditEntry(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditEntry(3) = "Action = 'Delete'"
            AuditEntry(4) = "EAModule = 'Site'"
            Dim dtNow As Date = Now
            ' Parts are not zero-padded, so 7 seconds past 14:05 is written as 14:5:7.
            AuditEntry(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            objAudit = CreateObject("EasyAccess.biz")
            ' Only indexes 0 to 5 are filled, and the remaining slots of the 256-element array
            ' stay empty.
            IsError = objAudit.EASave("Audit", "AuditID", AuditEntry, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objAudit = Nothing
        End If

        ' perform deletes of attachments that are attached to the site
        objTemp = CreateObject("EasyAccess.biz")
        ' Attachment rows go before the folder on disk, so a failed file removal cannot stop the
        ' rows from being deleted.
        IsError = objTemp.EADelete("Attachments", "EAModule = 'Site' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objTemp = Nothing

        AttachmentUNC = Session("AttachmentUNC")
        ' From here on errors are ignored even with tracing on, so a missing folder or locked file
        ' still lets ClearSite run.
        On Error Resume Next
        ' The folder is the base path plus "Site" and the id, so "Files" with id 42 gives
        ' "Files\Site42", and a trailing backslash is not doubled.
        If Right(AttachmentUNC, 1) = "\" Then
            AttachmentUNC = AttachmentUNC & "Site" & DBID.Text
        Else
            AttachmentUNC = AttachmentUNC & "\Site" & DBID.Text
        End If
        ' Kill removes only files, so a subfolder inside makes RmDir fail silently.
        Kill(AttachmentUNC & "\*.*")
        RmDir(AttachmentUNC)

        ClearSite()
EndProc:
    End Sub

    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo EndProc
        ' Returns the buttons to their state before the first click, so Delete must be pressed
        ' again to reach Yes.
        DeleteOffice.Text = Application.Item(Session("Language") & " Delete")
        DeleteOffice.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
EndProc:
    End Sub

    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo EndProc
        Dim objFunctions

        ' For LDAP logins the login type replaces the agent id, so permission is checked for the
        ' login type rather than the individual login.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentId = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentId = "LDAP-Contact"
        End If

        objFunctions = CreateObject("EasyAccess.biz")
        ' If an error jumps to EndProc first, the function returns the Boolean default False, so
        ' callers treat a failure as no permission.
        CheckPermissions = objFunctions.CheckPermissions(AgentId, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objFunctions = Nothing

EndProc:
    End Function

    Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo EndProc
        If Session("LoginType") = "Contact" Then

        End If
        ' The order matters: a Modify grant re-enables Save after a denied Create, so Save is
        ' disabled only when both Create and Modify are denied.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Contact") = False Then SaveOffice.Enabled = False
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then DeleteOffice.Enabled = False
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Contact") = True Then SaveOffice.Enabled = True

EndProc:
    End Function

End Class
