' Builds the approvals grid for the requisition whose ID is held in session, and handles the
' page's navigation links, the individual-or-group approver toggle, and the clear and
' delete-confirmation controls. BindData fetches approval rows through a late-bound business
' object, copies the returned ADO recordset into a DataSet, rebuilds the grid's columns in code,
' and then fills the paging and count labels. Several handlers write session flags before
' redirecting, so the target page can read them. When the session value "Tracing" is "False", a
' runtime error jumps to an empty label at the end of the method, and the method simply returns.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class RequisitionApprovals
    Inherits System.Web.UI.Page

    Public Sub BindData()
        ' With tracing off, an error anywhere below ends the method silently, and the grid keeps
        ' whatever state it had reached; with tracing on, the error goes to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim RS As New ADODB.Recordset
        Dim ApprovalIDButtonColumn As ButtonColumn
        Dim ApprovalGroupColumn, ApproverNameColumn, SequenceColumn, StatusColumn, ApprovalDeadlineColumn, DecidedByColumn, DecisionDateColumn As BoundColumn
        Dim EasyAccessFunctions As Object
        Dim FoundRows

        Dim RecordID = Session("RecordLockRequisitionID")

        ' With no requisition ID in session, the method returns before creating the business
        ' object, so the grid is neither cleared nor rebound.
        If RecordID Is Nothing Then
            Exit Sub
        End If

        ' The object is late-bound through Object, so EAGet and its argument list are resolved
        ' only at run time.
        EasyAccessFunctions = CreateObject("EasyAccess.biz")

        ' The filter selects approvals whose module is 'Requisition' and whose module ID equals
        ' the session's requisition ID, with the order string "ApprovalID Desc"; login type, login
        ' ID and session ID are passed along with the query.
        RS = EasyAccessFunctions.EAGet("Approval", "*", "EAModuleID= " & RecordID & " And EAModule = 'Requisition'", 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' This is the total count from the recordset, which is used for the "of N" part of the
        ' label, while the grid shows only the current page.
        FoundRows = RS.RecordCount
        Dim DW As New OleDbDataAdapter
        Dim DS As New DataSet

        ' The OleDbDataAdapter overload that takes an ADO recordset copies its rows into a table
        ' named "Results", and that table becomes DS.Tables(0).
        DW.Fill(DS, RS, "Results")
        ' Columns are cleared on each call so that binding again, such as on a postback, does not
        ' stack duplicate columns.
        DataGrid1.Columns.Clear()

        ApprovalIDButtonColumn = New ButtonColumn
        ' Header text comes from Application state, using the session language, a space and a
        ' suffix as the key; for example, Language "English" gives the key "English ID".
        ApprovalIDButtonColumn.HeaderText = Application.Item(Session("Language") & " ID")
        ApprovalIDButtonColumn.DataTextField = "ApprovalID"
        ' A click on this column raises the grid's item command with this CommandName, and the
        ' row's ApprovalID is shown as the link text.
        ApprovalIDButtonColumn.CommandName = "ApprovalID_Click"
        ApprovalIDButtonColumn.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(ApprovalIDButtonColumn)

        ApprovalGroupColumn = New BoundColumn
        ApprovalGroupColumn.HeaderText = Application.Item(Session("Language") & " Group")
        ApprovalGroupColumn.DataField = "ApprovalGroup"
        DataGrid1.Columns.Add(ApprovalGroupColumn)

        ApproverNameColumn = New BoundColumn
        ApproverNameColumn.HeaderText = Application.Item(Session("Language") & " Name")
        ApproverNameColumn.DataField = "ApproverName"
        DataGrid1.Columns.Add(ApproverNameColumn)

        SequenceColumn = New BoundColumn
        SequenceColumn.HeaderText = Application.Item(Session("Language") & " Sequence")
        SequenceColumn.DataField = "Sequence"
        DataGrid1.Columns.Add(SequenceColumn)

        StatusColumn = New BoundColumn
        StatusColumn.HeaderText = Application.Item(Session("Language") & " Status")
        StatusColumn.DataField = "Status"
        DataGrid1.Columns.Add(StatusColumn)

        ApprovalDeadlineColumn = New BoundColumn
        ApprovalDeadlineColumn.HeaderText = Application.Item(Session("Language") & " Deadline")
        ApprovalDeadlineColumn.DataField = "ApprovalDeadline"
        DataGrid1.Columns.Add(ApprovalDeadlineColumn)

        DecidedByColumn = New BoundColumn
        DecidedByColumn.HeaderText = Application.Item(Session("Language") & " Decision Maker")
        DecidedByColumn.DataField = "DecidedBy"
        DataGrid1.Columns.Add(DecidedByColumn)

        DecisionDateColumn = New BoundColumn
        DecisionDateColumn.HeaderText = Application.Item(Session("Language") & " Decision Date")
        DecisionDateColumn.DataField = "DecisionDate"
        DataGrid1.Columns.Add(DecisionDateColumn)

        DataGrid1.DataSource = DS.Tables(0)
        DataGrid1.DataBind()

        ' Items.Count counts only the rows bound on the current page, so zero hides both the grid
        ' and the page label.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the saved search criteria begin with "1=2", the no-approvals message is left
            ' blank instead of shown.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Approvals for this Requisition")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            ' CurrentPageIndex is zero-based, so 1 is added; for example, index 0 with PageCount 3
            ' reads "Viewing Page 1 of 3".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' The range arithmetic uses a fixed 10 rows per page; for example, CurrentPageIndex 1
            ' gives a start of (2*10)-9 = 11, and 4 items on that page give an end of 11+4-1 = 14.
            Dim CurrentStart As Integer = ((DataGrid1.CurrentPageIndex + 1) * 10) - 9
            Dim CurrentEnd As Integer = CurrentStart + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & CurrentStart & "- " & CurrentEnd & " " & Application.Item(Session("Language") & " of") & " " & FoundRows & " " & Application.Item(Session("Language") & " Approvals Found")
            NumFoundLabel.ForeColor = Color.White
        End If

        ' These releases are reached only when no error occurred; the error path jumps past them.
        DW.Dispose()
        EasyAccessFunctions = Nothing

ErrorHandler:

    End Sub


    ''' <summary>
    ''' Each of these three navigation handlers only redirects to a fixed page.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("RequisitionSearch.aspx")
    End Sub

    Private Sub WorklogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorklogButton.Click
        Response.Redirect("RequisitionPurchaseOrders.aspx")
    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' This sets "my requisitions" to True and "my pending requisitions" to False, so the
        ' search page receives exactly one of the two modes as True.
        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "True")

        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "False")

        ' Response.Redirect(url) ends the current response, so nothing after it runs.
        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:

    End Sub

    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' This mirrors LinkButton2_Click with the two flags swapped, selecting the pending mode
        ' instead.
        Session.Remove("MyPendingRequisitionsRedirect")
        Session.Add("MyPendingRequisitionsRedirect", "True")

        Session.Remove("MyRequisitionsRedirect")
        Session.Add("MyRequisitionsRedirect", "False")

        Response.Redirect("RequisitionSearch.aspx")

ErrorHandler:

    End Sub

    Protected Sub ChangePassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:

    End Sub

    Protected Sub LinkButton3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewRequisition")
        ' The flag is set before the redirect so that Requisition.aspx finds it on its first
        ' request.
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")

ErrorHandler:

    End Sub


    Protected Sub IndividualApproverRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles IndividualApproverRadioButton.CheckedChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The two modes are kept exclusive by hand: the chosen list and its label are enabled, and
        ' the other list and label are disabled.
        If IndividualApproverRadioButton.Checked = True Then
            GroupApprovalRadioButton.Checked = False
            ApprovalGroup.Enabled = False
            ApprovalGroupLabel.Enabled = False
            ApproverName.Enabled = True
            ApproverNameLabel.Enabled = True

            ' SelectedItem is Nothing when a list has no items, so this guard keeps Items(0) from
            ' being touched on an empty list. The first item is blanked in place and selected,
            ' rather than a new blank item being inserted.
            If Not IsNothing(ApprovalGroup.SelectedItem) Then
                ApprovalGroup.Items(0).Text = ""
                ApprovalGroup.Items(0).Value = ""
                ApprovalGroup.SelectedIndex = 0
            End If
        Else
            ' Unchecking the individual option forces the group option on, so one mode always
            ' stays selected.
            GroupApprovalRadioButton.Checked = True
            ApprovalGroup.Enabled = True
            ApprovalGroupLabel.Enabled = True
            ApproverName.Enabled = False
            ApproverNameLabel.Enabled = False

            If Not IsNothing(ApproverName.SelectedItem) Then
                ApproverName.Items(0).Text = ""
                ApproverName.Items(0).Value = ""
                ApproverName.SelectedIndex = 0
            End If
        End If

ErrorHandler:

    End Sub

    Protected Sub GroupApprovalRadioButton_CheckedChanged1(ByVal sender As Object, ByVal e As EventArgs) Handles GroupApprovalRadioButton.CheckedChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' This mirrors the individual-approver handler with the roles swapped; between them, the
        ' two handlers keep exactly one radio button checked.
        If GroupApprovalRadioButton.Checked = True Then
            IndividualApproverRadioButton.Checked = False
            ApprovalGroup.Enabled = True
            ApprovalGroupLabel.Enabled = True
            ApproverName.Enabled = False
            ApproverNameLabel.Enabled = False

            If Not IsNothing(ApproverName.SelectedItem) Then
                ApproverName.Items(0).Text = ""
                ApproverName.Items(0).Value = ""
                ApproverName.SelectedIndex = 0
            End If
        Else
            IndividualApproverRadioButton.Checked = True
            ApprovalGroup.Enabled = False
            ApprovalGroupLabel.Enabled = False
            ApproverName.Enabled = True
            ApproverNameLabel.Enabled = True

            If Not IsNothing(ApprovalGroup.SelectedItem) Then
                ApprovalGroup.Items(0).Text = ""
                ApprovalGroup.Items(0).Value = ""
                ApprovalGroup.SelectedIndex = 0
            End If
        End If

ErrorHandler:

    End Sub

    Protected Sub ClearFields()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' If Sequence has no items, these lines raise an error, and with tracing off the rest of
        ' the method, including the session removals, is skipped.
        Sequence.SelectedIndex = 0
        Sequence.SelectedItem.Text = ""
        ApprovalDeadline.Text = ""
        DecisionDate.Text = ""

        ActualApprover.Text = ""
        Comments.Text = ""

        ' The group, approver and rejection lists are emptied and refilled with one blank item,
        ' and the phase list is only emptied.
        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            ApprovalGroup.Items(0).Text = ""
        End If
        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            ApprovalPhase.Items.Clear()
        End If
        ' The status list is not cleared: a " " item is appended, and the text of whatever item is
        ' first is blanked.
        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            ApprovalStatus.Items.Add(" ")
            ApprovalStatus.Items(0).Text = ""
        End If
        If Not IsNothing(ApproverName.SelectedItem) Then
            ApproverName.Items.Clear()
            ApproverName.Items.Add(" ")
            ApproverName.Items(0).Text = ""
        End If
        If Not IsNothing(RejectionReason.SelectedItem) Then
            RejectionReason.Items.Clear()
            RejectionReason.Items.Add(" ")
            RejectionReason.Items(0).Text = ""
        End If

        DeleteApproval.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        RejectionReason.Enabled = False

        ' These two are enabled again further down, and the later assignments win, so both lists
        ' end up enabled.
        ApproverName.Enabled = False
        ApprovalGroup.Enabled = False

        SaveApproval.Text = Application.Item(Session("Language") & " Save")

        ' These removals outlast the redirect below, while every control change made in this
        ' method is lost when the browser requests the page again.
        Session.Remove("RecordLockRequisitionApprovalID")
        Session.Remove("RequisitionApprovalOriginalStatus")
        Session.Remove("HighlightedRequisitionApprovalsDatagridID")
        Session.Remove("RequisitionApprovalsPageIndex")
        Session.Remove("IsRequisitionApprover")

        'Initialize fields
        IndividualApproverRadioButton.Enabled = True
        GroupApprovalRadioButton.Enabled = True
        ApproverName.Enabled = True
        ApproverNameLabel.Enabled = True
        ApprovalGroup.Enabled = True
        ApprovalGroupLabel.Enabled = True
        ApprovalStatus.Enabled = True
        ApprovalStatusLabel.Enabled = True
        Sequence.Enabled = True
        SequenceLabel.Enabled = True
        SaveApproval.Enabled = True
        ApprovalDeadline.Enabled = True
        Label1.Enabled = True
        Comments.Enabled = True
        CommentsLabel.Enabled = True

        ' Redirecting to the same page gives a fresh request, so the form loads from scratch
        ' rather than from the control states set above.
        Response.Redirect("RequisitionApprovals.aspx")

ErrorHandler:

    End Sub

    Protected Sub ClearApproval_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearApproval.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Clearing is delegated so that other handlers can reuse the same reset-and-reload
        ' sequence.
        ClearFields()

ErrorHandler:

    End Sub

    Protected Sub DeleteApproval_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteApproval.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' If the login flag is missing, the redirect ends the response here and the confirmation
        ' state below is never set.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' No delete happens here; the button switches to a confirm prompt, disables itself so it
        ' cannot be pressed twice, and enables Yes and No.
        DeleteApproval.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteApproval.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

ErrorHandler:

    End Sub

    Protected Sub No_Click(ByVal sender As Object, ByVal e As EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' This cancels the confirm step by disabling Yes and No and restoring the button's normal
        ' "Delete" caption.
        Yes.Enabled = False
        No.Enabled = False

        ' Set up fields
        DeleteApproval.Text = Application.Item(Session("Language") & " Delete")
        DeleteApproval.Enabled = False

        ' The reload discards these control settings, so what the next request shows depends on
        ' how the page initializes itself.
        Response.Redirect("RequisitionApprovals.aspx")

ErrorHandler:

    End Sub

End Class
