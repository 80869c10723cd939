' Sends the user from the project item page to the organization, department or contact page, or to
' help. Each navigation handler first writes session values that the target page reads: search
' criteria and, for organizations and departments, the matching record's ID. Each one calls
' SaveDirtyData before Response.Redirect. The record ID comes from EAGet on a late-bound COM
' object, which is passed the session's login type, login ID and session ID. The three Clear
' procedures hand their work to bizClass.
Partial Public Class ProjectItems
    Inherits System.Web.UI.Page

#Region " Event Handlers "

    Private Sub ViewOrganization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewOrganization.Click

        ' When Tracing is anything but "False", errors propagate; otherwise any error is shown
        ' and the save and redirect are skipped.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0

        Dim objBiz
        Dim oRs As New ADODB.Recordset
        Dim nRecord As Long
        Dim sRecName As String

        ' A single space marks the list's blank entry. When it is selected, no criteria or lock ID
        ' is written, but the flag is still reset and the page still redirects.
        If Not Organization.SelectedItem.Text = " " Then
            Session.Remove("OrganizationSearchCriteria")
            ' Single quotes are doubled so the name stays inside the quoted SQL literal, so
            ' O'Brien becomes O''Brien. The % on both sides matches any organization name that
            ' contains the selected text.
            Session.Add("OrganizationSearchCriteria", "OrganizationName Like '%" & Replace(Organization.SelectedItem.Text, "'", "''") & "%'")
            sRecName = Organization.SelectedItem.Text

            objBiz = CreateObject("EasyAccess.biz")
            ' This is an exact-name match that returns up to 9999 rows sorted by name. Only the
            ' first row's ID is kept, so if two organizations share a name, the first one returned
            ' wins.
            oRs = objBiz.EAGet("Organization", "OrganizationID", "OrganizationName = '" & Replace(sRecName, "'", "''") & "'", 9999, "OrganizationName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()
                nRecord = oRs("OrganizationID").Value
                Session.Remove("RecordLockOrganizationID")
                ' Remove before Add replaces any earlier value. If no row matched, the previous
                ' lock ID stays in Session unchanged.
                Session.Add("RecordLockOrganizationID", nRecord)
            End If
            oRs.Close()
            objBiz = Nothing
        End If

        Session.Remove("OrganizationInitialLoad")
        Session.Add("OrganizationInitialLoad", False)

        SaveDirtyData()

        ' Response.Redirect ends the request by raising ThreadAbortException. The error handler
        ' filters that exception out so a normal redirect is not shown as an error.
        Response.Redirect("Organization.aspx")

        Exit Sub
ErrorHandler:
        ' The error text becomes a VBScript MsgBox. Double quotes are doubled and CR and LF are
        ' replaced with spaces so the message stays a single literal on one line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    ''' <summary>
    ''' This is the department version of ViewOrganization_Click and follows the same flow with the
    ''' Department session keys, lookup and target page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0

        Dim objBiz
        Dim oRs As New ADODB.Recordset
        Dim nRecord As Long
        Dim sRecName As String

        If Not Department.SelectedItem.Text = " " Then
            Session.Remove("DepartmentSearchCriteria")
            Session.Add("DepartmentSearchCriteria", "DepartmentName Like '%" & Replace(Department.SelectedItem.Text, "'", "''") & "%'")
            sRecName = Department.SelectedItem.Text

            objBiz = CreateObject("EasyAccess.biz")
            oRs = objBiz.EAGet("Department", "DepartmentID", "DepartmentName = '" & Replace(sRecName, "'", "''") & "'", 9999, "DepartmentName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not oRs.EOF Then
                oRs.MoveFirst()
                nRecord = oRs("DepartmentID").Value
                Session.Remove("RecordLockDepartmentID")
                Session.Add("RecordLockDepartmentID", nRecord)
            End If
            oRs.Close()
            objBiz = Nothing
        End If

        Session.Remove("DepartmentInitialLoad")
        Session.Add("DepartmentInitialLoad", False)

        SaveDirtyData()

        Response.Redirect("Department.aspx")

        Exit Sub
ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

    Private Sub ViewAssigneeProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewAssigneeProfile.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0

        ' Unlike the other two handlers, this one saves before checking the selection. The save
        ' runs even when no assignee is chosen.
        SaveDirtyData()

        ' SelectedItem is tested for Nothing first, so an empty list does not fail. The old
        ' highlight and page index are dropped so the contact grid reopens from its start,
        ' filtered on ContactID equal to the selected text.
        If Not IsNothing(AssignedTo.SelectedItem) AndAlso Not AssignedTo.SelectedItem.Text = " " Then
            Session.Remove("HighlightedContactDatagridID")
            Session.Remove("ContactPageIndex")
            Session.Remove("ContactDatagridType")
            Session.Add("ContactDatagridType", "Contact")
            Session.Remove("ContactSearchCriteria")
            Session.Add("ContactSearchCriteria", "ContactID = '" & Replace(AssignedTo.SelectedItem.Text, "'", "''") & "'")
        End If

        ' Both target pages receive the same session criteria. Only the page name changes with the
        ' ContactViaLDAP setting.
        If Session("ContactViaLDAP") = "Enabled" Then
            Response.Redirect("LDAPContact.aspx")
        Else
            Response.Redirect("Contact.aspx")
        End If

        Exit Sub
ErrorHandler:
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
        Exit Sub
    End Sub

#End Region

#Region " Procedures "

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

    ''' <summary>
    ''' When tracing is off, any error from bizClass is swallowed without a message, so the caller
    ''' cannot tell whether the clear succeeded.
    ''' </summary>
    Public Sub ClearDirtyChangeData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0

        Dim objBiz As New bizClass
        objBiz.ClearChangeDirtyData()
        objBiz = Nothing

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same error behaviour as ClearDirtyChangeData, applied to task data.
    ''' </summary>
    Public Sub ClearDirtyTaskData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0

        Dim objBiz As New bizClass
        objBiz.ClearTaskDirtyData()
        objBiz = Nothing

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same error behaviour as ClearDirtyChangeData, applied to requisition data.
    ''' </summary>
    Public Sub ClearDirtyRequisitionData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler Else On Error GoTo 0

        Dim objBiz As New bizClass
        objBiz.ClearRequisitionDirtyData()
        objBiz = Nothing

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

#End Region

End Class
