Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls


Partial Public Class IncidentApprovals
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Init runs before view state is loaded and before Load, so whatever is set up here exists
    ''' when postback data and events are applied.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' No part of this page had a Page_Load, yet nothing else fills its lists: checks the login, fills
    ''' the lists (groups, agents, statuses, phases, sequences, rejection reasons), loads the approval
    ''' DataGrid1_Click chose (Session "RecordLockIncidentApprovalID"), restores the grid page and the
    ''' highlighted row, then binds the grid and restores what the user had typed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When Session("Tracing") is "False", any runtime error jumps to the empty ErrorHandler
        ' label, so Page_Load stops quietly and the page renders with whatever state it had
        ' reached; with any other value, errors surface normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' The page only works inside an incident, because the header text and the approval context
        ' come from Session("RecordLockIncidentID"); without it the user is sent back to
        ' Incident.aspx.
        If Session("RecordLockIncidentID") Is Nothing Then
            Response.Redirect("Incident.aspx")
        End If
        ErrorMessage.Text = ""
        ' Every EAGet call below passes the login type, login ID and session ID from the session
        ' along with table, columns, filter, row limit and sort order; "1=1" as the filter asks
        ' for every row, up to 9999.
        Dim objBC As Object = CreateObject("BizClass.NET")
        Dim objRow As DataRow
        ' Translation, tooltips and the header are set only on the first request; view state keeps
        ' them on postbacks.
        If Not IsPostBack Then
            If Session("Language") <> "English" Then Translate()
            LoadToolTips()
            ApprovalsLabel.Text = "Approvals For Incident " & Session("RecordLockIncidentID")
        End If
        ' Each list is rebuilt only while it holds at most one item, so lists kept in view state
        ' are not refilled or duplicated on postback. For example, a list holding just the " "
        ' placeholder is cleared and refilled.
        If ApprovalGroup.Items.Count <= 1 Then
            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            For Each objRow In objBC.EAGet("Groups", "GroupName", "1=1", 9999, "GroupName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID).Tables(0).Rows
                ApprovalGroup.Items.Add(objRow("GroupName").ToString)
            Next
        End If
        If ApproverName.Items.Count <= 1 Then
            ApproverName.Items.Clear()
            ApproverName.Items.Add(" ")
            For Each objRow In objBC.EAGet("Agents", "AgentID", "1=1", 9999, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID).Tables(0).Rows
                ApproverName.Items.Add(objRow("AgentID").ToString)
            Next
        End If
        If ApprovalStatus.Items.Count <= 1 Then
            ApprovalStatus.Items.Clear()
            For Each strItem As String In New String() {" ", "Pending Approval", "Approved", "Rejected"}
                ApprovalStatus.Items.Add(strItem)
            Next
        End If
        If ApprovalPhase.Items.Count <= 1 Then
            ApprovalPhase.Items.Clear()
            For Each strItem As String In New String() {" ", "Initial", "Technical", "Financial", "Final"}
                ApprovalPhase.Items.Add(strItem)
            Next
        End If
        If Sequence.Items.Count <= 1 Then
            Sequence.Items.Clear()
            ' Sequence has no blank first item, so its item 0 is "1", and SelectListText
            ' overwrites that "1" when a stored sequence is not in 1 to 10.
            For intItem As Integer = 1 To 10
                Sequence.Items.Add(CStr(intItem))
            Next
        End If
        If RejectionReason.Items.Count <= 1 Then
            RejectionReason.Items.Clear()
            RejectionReason.Items.Add(" ")
            ' Only rejection reasons whose EAModule is 'Approval' are offered.
            For Each objRow In objBC.EAGet("RejectionReason", "RejectionReason", "EAModule='Approval'", 9999, "RejectionReasonID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID).Tables(0).Rows
                RejectionReason.Items.Add(objRow("RejectionReason").ToString)
            Next
        End If

        If Not IsPostBack Then
            ' The original status starts as " " on each first visit and is replaced with the
            ' stored status only when an approval row loads.
            Session.Remove("IncidentApprovalOriginalStatus")
            Session.Add("IncidentApprovalOriginalStatus", " ")
            ' The IsNumeric check keeps CLng from failing and keeps only a number in the filter
            ' text.
            If IsNumeric(Session("RecordLockIncidentApprovalID")) Then
                Dim dsApproval As DataSet = objBC.EAGet("Approval", "*", "ApprovalID = " & CLng(Session("RecordLockIncidentApprovalID")), 1, "ApprovalID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsApproval.Tables(0).Rows.Count > 0 Then
                    objRow = dsApproval.Tables(0).Rows(0)
                    DBID.Text = objRow("ApprovalID").ToString
                    ApprovalsLabel.Text = "Approval " & DBID.Text & " For Incident " & Session("RecordLockIncidentID")
                    SelectListText(Sequence, objRow("Sequence").ToString)
                    SelectListText(ApprovalPhase, objRow("Phase").ToString)
                    SelectListText(ApprovalStatus, objRow("Status").ToString)
                    SelectListText(ApproverName, objRow("ApproverName").ToString)
                    SelectListText(ApprovalGroup, objRow("ApprovalGroup").ToString)
                    SelectListText(RejectionReason, objRow("RejectionReason").ToString)
                    ' Any ApprovalType other than "Individual" is shown as a group approval, and
                    ' only the matching list stays enabled.
                    IndividualApprover.Checked = (objRow("ApprovalType").ToString = "Individual")
                    GroupApproval.Checked = Not IndividualApprover.Checked
                    ApproverName.Enabled = IndividualApprover.Checked
                    ApprovalGroup.Enabled = GroupApproval.Checked
                    ' ToString turns a DBNull column into an empty string, so missing dates and
                    ' names show as blank fields.
                    ApprovalDeadline.Text = objRow("ApprovalDeadline").ToString
                    Comments.Text = objRow("Comments").ToString
                    ActualApprover.Text = objRow("DecidedBy").ToString
                    DecisionDate.Text = objRow("DecisionDate").ToString
                    CreateDate.Text = objRow("CreateDate").ToString
                    Submitter.Text = objRow("Submitter").ToString
                    LastModifiedDate.Text = objRow("LastModifiedDate").ToString
                    LastModifiedBy.Text = objRow("LastModifiedBy").ToString
                    Session("IncidentApprovalOriginalStatus") = objRow("Status").ToString
                    DeleteApproval.Enabled = True
                End If
                dsApproval.Dispose()
            Else
                ' With no numeric approval ID there is nothing to delete. If the ID is numeric but
                ' matches no row, DeleteApproval keeps its current state.
                DeleteApproval.Enabled = False
            End If
        End If

        ' The page index must be set before BindData so the grid binds the page the user last
        ' viewed.
        If Not IsNothing(Session("IncidentApprovalsPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("IncidentApprovalsPageIndex"))
        End If
        BindData()
        If Not IsNothing(Session("HighlightedIncidentApprovalsDatagridID")) Then
            ' After binding, the saved row index may be past the rows on this page. For example, a
            ' stored 5 with 3 rows shown selects nothing.
            If CInt(Session("HighlightedIncidentApprovalsDatagridID")) < DataGrid1.Items.Count Then
                DataGrid1.SelectedIndex = CInt(Session("HighlightedIncidentApprovalsDatagridID"))
                DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
                DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            End If
        End If
        ' Typed values are restored after the fields are loaded from the database, so they
        ' override the stored values.
        If Not IsPostBack Then RestoreDirtyData()
        objBC = Nothing
        ' Exit Sub keeps the normal path from falling into the ErrorHandler label.
        Exit Sub
ErrorHandler:
    End Sub

    ' Selects the item with this text, or puts the text into the first item when the list lacks it.
    Private Sub SelectListText(ByVal List As DropDownList, ByVal Text As String)
        ' Blank or whitespace text leaves the list's current selection unchanged.
        If Trim(Text) = "" Then Exit Sub
        Dim objItem As ListItem = List.Items.FindByText(Text)
        ' A DropDownList cannot render with two selected items, so the old selection is cleared
        ' before a new one is set.
        List.ClearSelection()
        If objItem Is Nothing Then
            ' The first item is overwritten rather than a new one added. For example, a stored
            ' approver "X" that is missing from ApproverName turns the " " item into "X" and
            ' selects it.
            List.Items(0).Text = Text
            List.SelectedIndex = 0
        Else
            objItem.Selected = True
        End If
    End Sub

End Class
