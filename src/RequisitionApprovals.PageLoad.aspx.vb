Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class RequisitionApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills and drives the approval form of the requisition approvals page. On the first request
    ''' the Load handler fills the drop-down lists from the business object, loads the approval
    ''' whose ID is held in the session, and saves that approval's status; every request then
    ''' rebinds the approvals grid and re-highlights a stored row. A status change made later is
    ''' checked against the user's right to decide the approval, and the saved original status is
    ''' written back when the user has no such right. The session keys
    ''' RecordLockRequisitionApprovalID, RequisitionApprovalOriginalStatus and
    ''' HighlightedRequisitionApprovalsDatagridID carry this state between requests.
    ''' </summary>
    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub ApprovalStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApprovalStatus.SelectedIndexChanged
        Dim bizObject As Object
        ' Errors jump to ErrorHandler only when Tracing is "False"; otherwise they propagate. The
        ' handler just ends the Sub, so a failure also skips the rejection-reason update.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Admins skip both checks and go straight to enabling or disabling the rejection reason.
        If Session.Item("IsAdmin") = False Then
            ' For an individual approval, only the user named in ApproverName may change the
            ' status. Anyone else gets the status put back and a message box.
            If IndividualApproverRadioButton.Checked = True Then
                ' The login comparison ignores case.
                If UCase(ApproverName.SelectedItem.Text) <> UCase(Session.Item("LoginID")) Then
                    ' The index is reset before the text is changed so that the original status
                    ' text goes onto the first item.
                    ApprovalStatus.SelectedIndex = 0
                    ApprovalStatus.SelectedItem.Text = Session.Item("RequisitionApprovalOriginalStatus")
                    ' The message comes from Application, keyed by language plus this English
                    ' text, and shows as a VBScript MsgBox.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You are not the Individual Approver, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            ' For a group approval, the business object is asked whether the login ID belongs to
            ' the selected group.
            If GroupApprovalRadioButton.Checked = True Then
                ' With no group selected, or a blank group name, the membership check is skipped
                ' and the change stands.
                If Not IsNothing(ApprovalGroup.SelectedItem) Then
                    If Trim(ApprovalGroup.SelectedItem.Text) <> "" Then
                        bizObject = CreateObject("EasyAccess.biz")
                        Dim GroupCheckResult = bizObject.CheckAgentInGroup(Session.Item("LoginID"), ApprovalGroup.SelectedItem.Text, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
                        bizObject = Nothing
                        ' Failed membership takes the same restore-and-message path as the
                        ' individual check.
                        If GroupCheckResult = False Then
                            ApprovalStatus.SelectedIndex = 0
                            ApprovalStatus.SelectedItem.Text = Session.Item("RequisitionApprovalOriginalStatus")
                            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session.Item("Language") & " You are not in the Approval Group, and hence cannot decide this Approval.") & " "", vbInformation, """ & Session.Item("MsgBoxTitle") & """</script>"
                            Exit Sub
                        End If
                    End If
                End If
            End If

        End If

        ' Both Rejected and the selected text are looked up per language.
        If ApprovalStatus.SelectedItem.Text = Application.Item(Session.Item("Language") & " Rejected") Then
            RejectionReason.Enabled = True
            RejectionReasonLabel.Enabled = True
        Else
            RejectionReason.Enabled = False
            RejectionReasonLabel.Enabled = False
        End If

ErrorHandler:
    End Sub
    ' No file had the page's Load handler: it fills the lists, loads the approval chosen in the grid
    ' (Session RecordLockRequisitionApprovalID) and binds the requisition's approvals.
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' PageError sits after Exit Sub, so only an error reaches it. An error skips every later
        ' step, including BindData and the row highlighting.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' Timed-out sessions go to the login page and contact logins go to their console page.
        ' Redirect ends the request, so neither reaches the form.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Cleared on every request, so a message-box script written by an earlier postback is not
        ' sent again. Handlers that run after Load can still set it.
        ErrorMessage.Text = ""

        ' Lists and form fields are filled only on the first request. Postbacks leave them as they
        ' are here.
        If Not Page.IsPostBack Then
            If Session("Language") <> "English" Then
                Translate()
            End If
            ' This heading shows the requisition ID and is replaced below when an approval is
            ' loaded.
            WorklogLabel.Text = Application(Session("Language") & " Requisition Approvals") & " " & Session("RecordLockRequisitionID")

            Dim oBiz As Object = CreateObject("EasyAccess.biz")
            Dim rs As ADODB.Recordset
            Dim i As Integer

            ' Each list except Sequence starts with a blank entry at index 0. The status handler
            ' writes the original status onto that item when it resets the index to 0.
            ApprovalStatus.Items.Clear()
            ApprovalStatus.Items.Add(" ")
            rs = oBiz.getStatusList("Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not rs.EOF
                ApprovalStatus.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            End While
            rs.Close()

            ApprovalPhase.Items.Clear()
            ApprovalPhase.Items.Add(" ")
            ' Returns up to 9999 approval phases in PhaseID order. The other lookups below use the
            ' same limit, and their filter "1=1" places no restriction on rows.
            rs = oBiz.EAGet("Phase", "Phase", "EAModule='Approval'", 9999, "PhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not rs.EOF
                ApprovalPhase.Items.Add(rs.Fields("Phase").Value)
                rs.MoveNext()
            End While
            rs.Close()

            Sequence.Items.Clear()
            ' Sequence holds the fixed values 1 to 10 and has no blank entry, so index 0 is "1".
            For i = 1 To 10
                Sequence.Items.Add(CStr(i))
            Next

            ApproverName.Items.Clear()
            ApproverName.Items.Add(" ")
            rs = oBiz.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not rs.EOF
                ApproverName.Items.Add(rs.Fields("AgentID").Value)
                rs.MoveNext()
            End While
            rs.Close()

            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            rs = oBiz.EAGet("Groups", "GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not rs.EOF
                ApprovalGroup.Items.Add(rs.Fields("GroupName").Value)
                rs.MoveNext()
            End While
            rs.Close()

            RejectionReason.Items.Clear()
            RejectionReason.Items.Add(" ")
            rs = oBiz.EAGet("RejectionReason", "RejectionReason", "EAModule='Approval'", 9999, "RejectionReasonID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not rs.EOF
                RejectionReason.Items.Add(rs.Fields("RejectionReason").Value)
                rs.MoveNext()
            End While
            rs.Close()

            ' Delete and the Yes/No confirmation start disabled. Delete is enabled again only when
            ' an approval loads below.
            Yes.Enabled = False
            No.Enabled = False
            DeleteApproval.Enabled = False
            RejectionReason.Enabled = False
            ' Removed first so that, when no approval loads, no status from an earlier approval
            ' remains for the status handler to write back.
            Session.Remove("RequisitionApprovalOriginalStatus")

            ' The ID must be numeric, and CLng keeps the filter text a plain number.
            If Not IsNothing(Session("RecordLockRequisitionApprovalID")) AndAlso IsNumeric(Session("RecordLockRequisitionApprovalID")) Then
                rs = oBiz.EAGet("Approval", "*", "ApprovalID = " & CLng(Session("RecordLockRequisitionApprovalID")) & " And EAModule = 'Requisition'", 1, "ApprovalID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    DBID.Text = rs.Fields("ApprovalID").Value
                    WorklogLabel.Text = Application(Session("Language") & " Approval") & " " & DBID.Text & " " & Application(Session("Language") & " For Requisition") & " " & Session("RecordLockRequisitionID")
                    ' A field is copied only when it is not DBNull. Otherwise the control keeps
                    ' the blank or default filled in above.
                    If Not IsDBNull(rs.Fields("Comments").Value) Then Comments.Text = rs.Fields("Comments").Value
                    ' SelectText appends values missing from a list. For example, a stored
                    ' sequence of 12 is added after 10 and selected.
                    If Not IsDBNull(rs.Fields("Sequence").Value) Then SelectText(Sequence, rs.Fields("Sequence").Value)
                    If Not IsDBNull(rs.Fields("Status").Value) Then SelectText(ApprovalStatus, rs.Fields("Status").Value)
                    If Not IsDBNull(rs.Fields("Phase").Value) Then SelectText(ApprovalPhase, rs.Fields("Phase").Value)
                    If Not IsDBNull(rs.Fields("ApproverName").Value) Then SelectText(ApproverName, rs.Fields("ApproverName").Value)
                    If Not IsDBNull(rs.Fields("ApprovalGroup").Value) Then SelectText(ApprovalGroup, rs.Fields("ApprovalGroup").Value)
                    If Not IsDBNull(rs.Fields("RejectionReason").Value) Then SelectText(RejectionReason, rs.Fields("RejectionReason").Value)
                    If Not IsDBNull(rs.Fields("ApprovalDeadline").Value) Then ApprovalDeadline.Text = rs.Fields("ApprovalDeadline").Value
                    If Not IsDBNull(rs.Fields("DecisionDate").Value) Then DecisionDate.Text = rs.Fields("DecisionDate").Value
                    If Not IsDBNull(rs.Fields("DecidedBy").Value) Then ActualApprover.Text = rs.Fields("DecidedBy").Value

                    ' Appending "" turns a DBNull ApprovalType into an empty string, so an
                    ' approval without a type is shown as a group approval.
                    IndividualApproverRadioButton.Checked = (rs.Fields("ApprovalType").Value & "" = "Individual")
                    GroupApprovalRadioButton.Checked = Not IndividualApproverRadioButton.Checked
                    ApproverName.Enabled = IndividualApproverRadioButton.Checked
                    ApproverNameLabel.Enabled = IndividualApproverRadioButton.Checked
                    ApprovalGroup.Enabled = GroupApprovalRadioButton.Checked
                    ApprovalGroupLabel.Enabled = GroupApprovalRadioButton.Checked
                    RejectionReason.Enabled = (ApprovalStatus.SelectedItem.Text = "Rejected")

                    ' This is the text the status handler restores. An approval with no status
                    ' selects the blank first entry, so " " is saved.
                    Session.Add("RequisitionApprovalOriginalStatus", ApprovalStatus.SelectedItem.Text)
                    DeleteApproval.Enabled = True
                    SaveApproval.Text = Application(Session("Language") & " Modify")
                End If
                rs.Close()
            End If
            oBiz = Nothing
        End If

        ' Runs on every request, postbacks included, so the grid is rebuilt before the control
        ' event handlers run.
        BindData()

        ' The stored index is a row position on the current page and is applied only when the page
        ' has more rows. For example, index 3 needs at least 4 rows.
        If Not IsNothing(Session("HighlightedRequisitionApprovalsDatagridID")) AndAlso DataGrid1.Items.Count > CInt(Session("HighlightedRequisitionApprovalsDatagridID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedRequisitionApprovalsDatagridID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
        ' Keeps normal completion from falling into the PageError label.
        Exit Sub
PageError:
    End Sub

    ''' <summary>
    ''' FindByText matches the exact text, so a stored value that is not in the list is appended and
    ''' then selected. ClearSelection comes first because a DropDownList cannot render with more
    ''' than one item selected.
    ''' </summary>
    Private Sub SelectText(ByVal List As DropDownList, ByVal Text As String)
        If List.Items.FindByText(Text) Is Nothing Then List.Items.Add(Text)
        List.ClearSelection()
        List.Items.FindByText(Text).Selected = True
    End Sub
End Class
