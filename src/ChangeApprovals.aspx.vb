Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ChangeApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Init fires before view state is restored and before Load. Anything InitializeComponent sets
    ''' up is therefore in place before postback events such as button clicks are raised.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every request: sends expired sessions to the login page and contacts to their console;
    ''' on first load sets the captions and fills the lists, then loads the approval chosen in the grid
    ''' (Session("RecordLockChangeApprovalID")) into the form and notes its status and whether the
    ''' login may decide it; binds the grid of the change's approvals on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When Tracing is anything but "False", including unset, no handler is installed and
        ' errors surface normally; with "False", any runtime error jumps to PageError at the end,
        ' which leaves the method quietly with the page only partly filled.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' A missing LoggedIn value means the session has expired; Exit Sub keeps the rest of the
        ' method from running against empty session values.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
            Exit Sub
        End If
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Clears any message carried over in view state from the previous postback, so each
        ' request starts without one.
        ErrorMessage.Text = ""

        ' Lists and form fields are filled only on first load; on postback their items and
        ' selections come back from view state, and refilling them would throw away the user's
        ' choices.
        If Not Page.IsPostBack Then
            LoadToolTips()
            If Session("Language") <> "English" Then
                Translate()
            End If
            ' The caption key joins the language and a phrase, e.g. "French Approvals for Change",
            ' so Application holds one caption per language.
            ApprovalsLabel.Text = Application(Session("Language") & " Approvals for Change") & " " & Session("RecordLockChangeID")

            Dim oBiz As Object = CreateObject("EasyAccess.biz")
            Dim rs As ADODB.Recordset
            Dim i As Integer

            ApprovalStatus.Items.Clear()
            ' Each lookup list starts with a single-space item so "nothing chosen" can be selected
            ' and the first real value is not preselected.
            ApprovalStatus.Items.Add(" ")
            rs = oBiz.getStatusList("Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The recordset is read to EOF, adding each value as item text, and closed before the
            ' variable is reused for the next list.
            While Not rs.EOF
                ApprovalStatus.Items.Add(rs.Fields("Status").Value)
                rs.MoveNext()
            End While
            rs.Close()

            ApprovalPhase.Items.Clear()
            ApprovalPhase.Items.Add(" ")
            ' Only phases whose EAModule is 'Approval' are listed, ordered by PhaseID, with up to
            ' 9999 rows.
            rs = oBiz.EAGet("Phase", "Phase", "EAModule='Approval'", 9999, "PhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            While Not rs.EOF
                ApprovalPhase.Items.Add(rs.Fields("Phase").Value)
                rs.MoveNext()
            End While
            rs.Close()

            ' Sequence offers only 1 to 10 and has no blank item; a stored value outside that
            ' range, e.g. 12, is appended by SelectText when the record loads.
            Sequence.Items.Clear()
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

            ' Default state for a new approval: delete and rejection reason stay off unless a
            ' stored approval is found below.
            Yes.Enabled = False
            No.Enabled = False
            DeleteApproval.Enabled = False
            RejectionReason.Enabled = False
            ' Clearing both keys keeps values from a previously viewed approval from leaking in;
            ' IsChangeApprover is reset to True and is only lowered below for a non-admin viewing
            ' a stored approval.
            Session.Remove("ChangeApprovalOriginalStatus")
            Session.Remove("IsChangeApprover")
            Session.Add("IsChangeApprover", True)

            ' The IsNumeric check and CLng make sure only a number goes into the filter text; a
            ' missing or non-numeric ID leaves the form blank in add mode.
            If Not IsNothing(Session("RecordLockChangeApprovalID")) AndAlso IsNumeric(Session("RecordLockChangeApprovalID")) Then
                rs = oBiz.EAGet("Approval", "*", "ApprovalID = " & CLng(Session("RecordLockChangeApprovalID")) & " And EAModule = 'Change'", 1, "ApprovalID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If Not rs.EOF Then
                    DBID.Text = rs.Fields("ApprovalID").Value
                    ' For English this reads like "Approval 42 For Change 7".
                    ApprovalsLabel.Text = Application(Session("Language") & " Approval") & " " & DBID.Text & " " & Application(Session("Language") & " For Change") & " " & Session("RecordLockChangeID")
                    ' DBNull fields are skipped so their controls keep their empty defaults.
                    If Not IsDBNull(rs.Fields("Comments").Value) Then Comments.Text = rs.Fields("Comments").Value
                    If Not IsDBNull(rs.Fields("Sequence").Value) Then SelectText(Sequence, rs.Fields("Sequence").Value)
                    If Not IsDBNull(rs.Fields("Status").Value) Then SelectText(ApprovalStatus, rs.Fields("Status").Value)
                    If Not IsDBNull(rs.Fields("Phase").Value) Then SelectText(ApprovalPhase, rs.Fields("Phase").Value)
                    If Not IsDBNull(rs.Fields("ApproverName").Value) Then SelectText(ApproverName, rs.Fields("ApproverName").Value)
                    If Not IsDBNull(rs.Fields("ApprovalGroup").Value) Then SelectText(ApprovalGroup, rs.Fields("ApprovalGroup").Value)
                    If Not IsDBNull(rs.Fields("RejectionReason").Value) Then SelectText(RejectionReason, rs.Fields("RejectionReason").Value)
                    If Not IsDBNull(rs.Fields("ApprovalDeadline").Value) Then ApprovalDeadline.Text = rs.Fields("ApprovalDeadline").Value
                    If Not IsDBNull(rs.Fields("DecisionDate").Value) Then DecisionDate.Text = rs.Fields("DecisionDate").Value
                    If Not IsDBNull(rs.Fields("DecidedBy").Value) Then ActualApprover.Text = rs.Fields("DecidedBy").Value
                    If Not IsDBNull(rs.Fields("Submitter").Value) Then Submitter.Text = rs.Fields("Submitter").Value
                    If Not IsDBNull(rs.Fields("CreateDate").Value) Then CreateDate.Text = rs.Fields("CreateDate").Value
                    If Not IsDBNull(rs.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = rs.Fields("LastModifiedBy").Value
                    If Not IsDBNull(rs.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = rs.Fields("LastModifiedDate").Value

                    ' Appending "" turns DBNull into an empty string; any value other than
                    ' "Individual", null included, counts as a group approval.
                    IndividualApprover.Checked = (rs.Fields("ApprovalType").Value & "" = "Individual")
                    GroupApproval.Checked = Not IndividualApprover.Checked
                    ' Only the control that matches the approval type is enabled, so the other one
                    ' cannot be edited.
                    ApproverName.Enabled = IndividualApprover.Checked
                    ApproverNameLabel.Enabled = IndividualApprover.Checked
                    ApprovalGroup.Enabled = GroupApproval.Checked
                    ApprovalGroupLabel.Enabled = GroupApproval.Checked
                    ' If Status was null, the blank first item is the selection, so the reason
                    ' stays disabled; it is enabled only for "Rejected".
                    RejectionReason.Enabled = (ApprovalStatus.SelectedItem.Text = "Rejected")

                    ' The status as stored is kept in session for later requests, since the list's
                    ' selection can change before a postback.
                    Session.Add("ChangeApprovalOriginalStatus", ApprovalStatus.SelectedItem.Text)
                    ' Only the named approver, a member of the approval group or an administrator
                    ' may decide or change the approval.
                    If Session("IsAdmin") <> True Then
                        If IndividualApprover.Checked Then
                            ' The comparison ignores case, so "agent1" matches a login of
                            ' "AGENT1".
                            Session("IsChangeApprover") = (UCase(ApproverName.SelectedItem.Text) = UCase(Session("LoginID")))
                        Else
                            ' With a null group the blank " " item is the selection, and that text
                            ' is what gets checked.
                            Session("IsChangeApprover") = oBiz.CheckAgentInGroup(Session("LoginID"), ApprovalGroup.SelectedItem.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
                        End If
                    End If
                    ' Delete is offered, and the save caption becomes Modify, only once a stored
                    ' approval has been loaded.
                    DeleteApproval.Enabled = True
                    SaveApproval.Text = Application(Session("Language") & " Modify")
                End If
                rs.Close()
            End If
            oBiz = Nothing

            ' Runs last in the first-load block, so whatever it sets takes precedence over the
            ' values loaded from the database above.
            RestoreDirtyData()
        End If

        ' Outside the IsPostBack block, so the grid is rebound on every request.
        BindData()

        ' The saved row index is applied only when the grid has more rows than it, e.g. index 3
        ' needs at least 4 rows, so a stale index is ignored.
        If Not IsNothing(Session("HighlightedChangeApprovalsDatagridID")) AndAlso DataGrid1.Items.Count > CInt(Session("HighlightedChangeApprovalsDatagridID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedChangeApprovalsDatagridID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
        ' Keeps the normal path from falling through into the PageError label.
        Exit Sub
PageError:
    End Sub

    ' Selects the list item with this text, adding it when the list does not hold it.
    Private Sub SelectText(ByVal List As DropDownList, ByVal Text As String)
        ' FindByText needs an exact, case-sensitive match; a stored value missing from the lookup
        ' list is appended at the end so it still shows.
        If List.Items.FindByText(Text) Is Nothing Then List.Items.Add(Text)
        ' A DropDownList throws if more than one item is selected, so the previous selection is
        ' cleared first.
        List.ClearSelection()
        List.Items.FindByText(Text).Selected = True
    End Sub

End Class
