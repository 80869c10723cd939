' Handles organization deletion and the sorting and paging of the results grid on an ASP.NET page,
' keeping most of its state in Session. Deletion takes two steps. The delete button validates the
' ID and permission, then hands over to Yes/No buttons. Yes re-checks permission, detaches
' departments and contacts, and deletes dependent rows and the organization row. It then
' optionally writes an audit row and removes the attachment folder. Sorting and paging store their
' choice in Session and rebind the grid.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class f
    Inherits System.Web.UI.Page

    Private Sub DeleteCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCompany.Click

        ' Errors are routed to the empty label below only when Tracing is "False"; with any other
        ' value they propagate to the page.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' An empty ID means no organization is loaded. Message text is looked up in Application
        ' state by prefixing the session language to the English phrase, and it is shown through a
        ' client-side VBScript MsgBox.
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' Inform the user. Alert only works in IE Browsers
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Organization to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        '----Check user security preferences------'
        If CheckPermissions(Session("LoginID"), "Delete", "Contact") = False Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete an Organization") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        ' Nothing is deleted here. The button is disabled and relabelled, so only the Yes postback
        ' performs the deletion.
        DeleteCompany.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteCompany.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
        Exit Sub
        '-----Error handler
ErrorHandler:
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        '----Error handler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        '---Check User Privileges
        ' Create instance of Recordset object
        Dim rs As New ADODB.Recordset

        ' Permission is checked again because Yes arrives as a separate postback. Unlike the check
        ' in DeleteCompany_Click, quotes in the login ID are doubled here.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Contact") = False Then
            ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to delete an Organization") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>")
            Exit Sub
        End If
        ' DBID is concatenated into every criteria string below, so a non-numeric value ends the
        ' handler without any message.
        If Not IsNumeric(DBID.Text) Then Exit Sub
        '---Reset References
        Dim Criteria, myResult As String
        Dim bizObject, objBizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        ' Departments and contacts are detached by nulling their organization fields rather than
        ' deleted, and this happens before the organization row is removed.
        myResult = bizObject.EASQL("Update Department Set OrganizationName = NULL, OrganizationID = NULL Where OrganizationID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing
        '---Reset Contacts
        bizObject = CreateObject("EasyAccess.biz")
        myResult = bizObject.EASQL("Update Contact Set OrganizationName = NULL, OrganizationID = NULL Where OrganizationID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        'Enterprise Object Transaction Section
        bizObject = Nothing
        '---Clear Organization selection
        Session.Remove("OriginalOrganizationName")
        'Delete the journal records
        Criteria = "EAModule = 'Organization' and EAModuleID = " & DBID.Text
        ' Each table is cleared through a new business object. Each result is overwritten in
        ' myResult by the next call, so the sequence continues unless a call raises an error.
        objBizObject = CreateObject("EasyAccess.biz")
        myResult = objBizObject.EADelete("JournalEntry", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizObject = Nothing

        Criteria = "EAModule = 'Organization' and EAModuleID = " & DBID.Text
        objBizObject = CreateObject("EasyAccess.biz")
        myResult = objBizObject.EADelete("Attribute", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizObject = Nothing

        ' Associations are removed whichever side of the link the organization is on.
        Criteria = "(EAModule = 'Organization' and EAModuleID = " & DBID.Text & ") or (AssociatedEAModule = 'Organization' and AssociatedEAModuleID = " & DBID.Text & ")"
        objBizObject = CreateObject("EasyAccess.biz")
        myResult = objBizObject.EADelete("Association", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizObject = Nothing
        'delete the Organization record
        Criteria = "OrganizationID = " & DBID.Text
        objBizObject = CreateObject("EasyAccess.biz")
        myResult = objBizObject.EADelete("Organization", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizObject = Nothing
        'Audit Trail
        If Session("Auditing") = "Enabled" Then
            Dim Fields()
            ' Fields holds "column = value" strings; only the first six slots are filled and the
            ' rest stay Nothing.
            ReDim Fields(255)
            Fields(0) = "ID = " & DBID.Text
            Fields(1) = "AuditField = 'Delete Organization'"
            Fields(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            Fields(3) = "Action = 'Delete'"
            Fields(4) = "EAModule = 'Organization'"
            Dim dtNow As Date = DateAndTime.Now
            ' Date parts are not zero-padded: 9:07:03 on day 5 of month 3 yields "...-3-5 9:7:3".
            Fields(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            objBizObject = CreateObject("EasyAccess.biz")
            myResult = objBizObject.EASave("Audit", "AuditID", Fields, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBizObject = Nothing
        End If
        '--------Clean up Attachments table
        objBizObject = CreateObject("EasyAccess.biz")
        myResult = objBizObject.EADelete("Attachments", "EAModule = 'Organization' And EAModuleID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizObject = Nothing
        '---Directory cleanup routine
        Dim attachmentUpload As String
        attachmentUpload = Session("AttachmentUNC")
        ' This replaces the earlier handler regardless of Tracing, so a missing folder or missing
        ' files no longer raises an error here or in ClearOrganization.
        On Error Resume Next
        If Right(attachmentUpload, 1) = "\" Then
            ' With AttachmentUNC "D:\Uploads\" and ID 42 this gives "D:\Uploads\Organization42";
            ' without the trailing slash, one is added.
            attachmentUpload = attachmentUpload & "Organization" & DBID.Text
        Else
            attachmentUpload = attachmentUpload & "\" & "Organization" & DBID.Text
        End If
        ' Files are deleted first because RmDir only removes an empty directory; a subfolder would
        ' leave the directory in place.
        Kill(attachmentUpload & "\" & "*.*")
        RmDir(attachmentUpload)

        '-----Clear Organization selection
        ClearOrganization()
        Exit Sub

        '-----Error handler
ErrorHandler:
        ' This point is reached only for errors raised before On Error Resume Next while Tracing
        ' is "False". Unlike the other messages, this one is not localized.
        ErrorMessage.Text = ("<script language=""vbscript"">MsgBox  "" The Organization could not be fully deleted. "", vbCritical, """ & Session("MsgBoxTitle") & """</script>")
    End Sub
    ''' <summary>
    ''' Reverses the confirmation state set by DeleteCompany_Click and restores the localized Delete
    ''' caption.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteCompany.Text = Application.Item(Session("Language") & " Delete")
        DeleteCompany.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub
    ''' <summary>
    ''' Delegates the decision to the business object, replacing the agent ID with a fixed role name
    ''' for the two LDAP login types. If an error is swallowed before the assignment, the function
    ''' returns False, so callers treat the failure as a denial.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        '----Error handler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        '---Set the LoginID if LDAP LoginType was used
        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim ReturnValue As Boolean
        Dim objBizObject As Object = CreateObject("EasyAccess.biz")
        ReturnValue = objBizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = ReturnValue
        objBizObject = Nothing
        Exit Function
        '----Error Handler
ErrorHandler:
    End Function

    ''' <summary>
    ''' Enables or disables the Save and Delete buttons according to permissions. Modify permission
    ''' re-enables Save even after Create was denied, so Save stays disabled only when both are
    ''' missing.
    ''' </summary>
    Function SetLoginView()
        '----Error handler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim LDAPManageContact
        If Session("LoginType") = "Contact" Then
            LDAPManageContact = False
        End If
        If CheckPermissions(Session("LoginID"), "Create", "Contact") = False Then
            SaveCompany.Enabled = False
        End If
        If CheckPermissions(Session("LoginID"), "Delete", "Contact") = False Then
            DeleteCompany.Enabled = False
        End If
        If CheckPermissions(Session("LoginID"), "Modify", "Contact") = True Then
            SaveCompany.Enabled = True
        End If
        '----Error Handler
ErrorHandler:

    End Function

    ''' <summary>
    ''' Clicking the column that is already sorted toggles the order between Asc and Desc. Choosing
    ''' a new column keeps the stored order. The names C1 to C5 map to a zero-based index, so C3
    ''' stores 2; any other expression leaves no index in Session.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        '----Error handler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'Reverse the sort order
        If Session("OrganizationSearchSortColumn") = e.SortExpression Then
            If Session("OrganizationSearchSortOrder") = "Desc" Then
                Session.Remove("OrganizationSearchSortOrder")
                Session.Add("OrganizationSearchSortOrder", "Asc")
            Else
                Session.Remove("OrganizationSearchSortOrder")
                Session.Add("OrganizationSearchSortOrder", "Desc")
            End If
        End If
        'Set the sort column and sort column index
        Session.Remove("OrganizationSearchSortColumn")
        Session.Add("OrganizationSearchSortColumn", e.SortExpression)
        Session.Remove("OrganizationSearchSortColumnNumber")
        If Session("OrganizationSearchSortColumn") = "C1" Then Session.Add("OrganizationSearchSortColumnNumber", 0)
        If Session("OrganizationSearchSortColumn") = "C2" Then Session.Add("OrganizationSearchSortColumnNumber", 1)
        If Session("OrganizationSearchSortColumn") = "C3" Then Session.Add("OrganizationSearchSortColumnNumber", 2)
        If Session("OrganizationSearchSortColumn") = "C4" Then Session.Add("OrganizationSearchSortColumnNumber", 3)
        If Session("OrganizationSearchSortColumn") = "C5" Then Session.Add("OrganizationSearchSortColumnNumber", 4)
        ' The stored highlight is dropped, and the grid is rebound with the grid type saved in
        ' Session.
        Session.Remove("HighlightedOrganizationDatagridID")
        BindData(Session("OrganizationDatagridType"))

        '----Error Handler
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Stores the new page index in Session so it outlasts this request, then clears the highlight
    ''' and rebinds with the same stored grid type that sorting uses.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        '----Error handler
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        DataGrid1.CurrentPageIndex = e.NewPageIndex 'Get the value of the new desired page
        Session.Remove("OrganizationPageIndex")
        Session.Add("OrganizationPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedOrganizationDatagridID")
        BindData(Session("OrganizationDatagridType"))

        '----Error Handler
ErrorHandler:
    End Sub

End Class
