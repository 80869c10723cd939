' Shows and edits the approval steps of the purchase order locked in the session. BindData fetches
' approval rows through a late-bound COM object as an ADO recordset, copies them into a DataSet
' with an OleDbDataAdapter, builds the grid columns at run time and fills the page and count
' labels. Other handlers switch between individual and group approver lists, run a two-step delete
' confirmation, reset the form and its session keys, or redirect elsewhere. All visible text comes
' from Application entries keyed by the session language plus a phrase. Errors are trapped only
' when Session("Tracing") equals "False"; a trapped error jumps to the empty label at the end of
' the method.
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB
Partial Public Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page

    Public Sub BindData()
        ' When Tracing is anything other than "False", no handler is installed and run-time errors
        ' propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'use ADO.Net to access recordset
        Dim DBCommand As OleDb.OleDbDataAdapter
        Dim DBDataSet As DataSet
        Dim EasyAccessObject As Object
        Dim RS As New Recordset
        Dim RecordCount
        Dim PurchaseOrderID


        'see whether this session is in read only mode
        'because another PurchaseOrder has been selected
        'to edit.
        PurchaseOrderID = Session("RecordLockPurchaseOrderID")

        ' The lock ID is concatenated into the filter text passed to EAGet, so the method ends
        ' without a query when it is missing or not numeric.
        If IsNothing(PurchaseOrderID) Then Exit Sub
        If Not IsNumeric(PurchaseOrderID) Then Exit Sub

        ' Created late-bound by ProgID, so EAGet and its arguments are resolved only at run time.
        EasyAccessObject = CreateObject("EasyAccess.biz")
        'NOTE:data from COM in ADO.NET is 3 - 4 times slower so go through ADO instead

        RS = EasyAccessObject.EAGet("Approval", "*", "EAModuleID= " & PurchaseOrderID & " And EAModule = 'PurchaseOrder'", 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Taken from the recordset as the total row count for the "of N" part of NumFoundLabel;
        ' DataGrid1.Items.Count later holds only the rows on the current page.
        RecordCount = RS.RecordCount

        DBCommand = New OleDb.OleDbDataAdapter
        DBDataSet = New DataSet
        ' Fill copies the ADO rows into a table named "Results"; the DataSet is new, so Tables(0)
        ' at the binding step is this table.
        DBCommand.Fill(DBDataSet, RS, "Results")

        ' Columns are rebuilt on every call, so clearing first prevents a second bind from adding
        ' duplicate columns.
        DataGrid1.Columns.Clear()

        Dim myBoundColumn As ButtonColumn
        myBoundColumn = New ButtonColumn()
        ' Header keys are the language plus a phrase; for example, a session language of "English"
        ' reads Application("English ID").
        myBoundColumn.HeaderText = CType(Application.Item(Session("Language") & " ID"), String)
        myBoundColumn.DataTextField = "ApprovalID"
        ' Clicking an ID raises the grid's item command with this command name, letting the click
        ' be recognised by name.
        myBoundColumn.CommandName = "ApprovalID_Click"
        myBoundColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(myBoundColumn)

        Dim myBoundColumn6 As BoundColumn
        myBoundColumn6 = New BoundColumn()
        myBoundColumn6.HeaderText = CType(Application.Item(Session("Language") & " Group"), String)
        myBoundColumn6.DataField = "ApprovalGroup"
        DataGrid1.Columns.Add(myBoundColumn6)

        Dim myBoundColumn2 As BoundColumn
        myBoundColumn2 = New BoundColumn()
        myBoundColumn2.HeaderText = CType(Application.Item(Session("Language") & " Name"), String)
        myBoundColumn2.DataField = "ApproverName"
        DataGrid1.Columns.Add(myBoundColumn2)

        Dim myBoundColumn8 As BoundColumn
        myBoundColumn8 = New BoundColumn()
        myBoundColumn8.HeaderText = CType(Application.Item(Session("Language") & " Sequence"), String)
        myBoundColumn8.DataField = "Sequence"
        DataGrid1.Columns.Add(myBoundColumn8)

        Dim myBoundColumn9 As BoundColumn
        myBoundColumn9 = New BoundColumn()
        myBoundColumn9.HeaderText = CType(Application.Item(Session("Language") & " Status"), String)
        myBoundColumn9.DataField = "Status"
        DataGrid1.Columns.Add(myBoundColumn9)

        Dim myBoundColumn11 As BoundColumn
        myBoundColumn11 = New BoundColumn()
        myBoundColumn11.HeaderText = CType(Application.Item(Session("Language") & " Deadline"), String)
        myBoundColumn11.DataField = "ApprovalDeadline"
        DataGrid1.Columns.Add(myBoundColumn11)

        Dim myBoundColumn4 As BoundColumn
        myBoundColumn4 = New BoundColumn()
        myBoundColumn4.HeaderText = CType(Application.Item(Session("Language") & " Decision Maker"), String)
        myBoundColumn4.DataField = "DecidedBy"
        DataGrid1.Columns.Add(myBoundColumn4)

        Dim myBoundColumn5 As BoundColumn
        myBoundColumn5 = New BoundColumn()
        myBoundColumn5.HeaderText = CType(Application.Item(Session("Language") & " Decision Date"), String)
        myBoundColumn5.DataField = "DecisionDate"
        DataGrid1.Columns.Add(myBoundColumn5)


        ' Columns appear in the order they were added above (ID, Group, Name, Sequence, Status,
        ' Deadline, Decision Maker, Decision Date), not in the order of the variable numbers.
        DataGrid1.DataSource = DBDataSet.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, both the grid and the page label are hidden.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False

            ' When the session search criteria string begins with "1=2", the label is blanked
            ' instead of showing the no-approvals message.
            If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = CType(Application.Item(Session("Language") & " No Approvals for this PurchaseOrder"), String)
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            'display page number
            PageLabel1.Text = CType(Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & Application.Item(Session("Language") & " of") & " " & DataGrid1.PageCount, String)
            ' CurrentPageIndex is zero-based, which is why the page label adds 1 to it.
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim FromRow As Integer
            Dim ToRow As Integer
            ' This assumes ten rows per page. For example, page index 2 gives FromRow = 3*10-9 =
            ' 21; with 4 rows shown, ToRow = 21+4-1 = 24, so the label reads "Displaying 21- 24 of
            ' RecordCount".
            FromRow = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            ToRow = FromRow + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = CType(Application.Item(Session("Language") & " Displaying") & " " & FromRow & "- " & ToRow & " " & Application.Item(Session("Language") & " of") & " " & RecordCount & " " & Application.Item(Session("Language") & " Approvals Found"), String)

            NumFoundLabel.ForeColor = System.Drawing.Color.White

        End If
        ' A trapped error jumps straight to ErrorHandler, so these release steps run only on the
        ' normal path.
        DBCommand.Dispose()

        EasyAccessObject = Nothing
ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' Returns to the purchase order search page.
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Private Sub WorklogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorklogButton.Click
        ' Opens the purchase order attachments page.
        Response.Redirect("PurchaseOrderAttachments.aspx")
    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        ' Opens the requisition console.
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    Protected Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Mirrors GroupApprovalRadioButton_CheckedChanged1 so that exactly one of the approver-name or
    ''' approval-group lists is enabled. The list being disabled has its first entry's text and
    ''' value overwritten with blanks and selected, so no earlier choice remains selected. This
    ''' happens only when that list has a selected item, which also keeps Items(0) from being read
    ''' on an empty list.
    ''' </summary>
    Protected Sub IndividualApproverRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IndividualApproverRadioButton.CheckedChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If IndividualApproverRadioButton.Checked Then
            GroupApprovalRadioButton.Checked = False
            ApprovalGroup.Enabled = False
            ApprovalGroupLabel.Enabled = False
            ApproverName.Enabled = True
            ApproverNameLabel.Enabled = True
            If Not IsNothing(ApprovalGroup.SelectedItem) Then
                ApprovalGroup.Items(0).Text = ""
                ApprovalGroup.Items(0).Value = ""
                ApprovalGroup.SelectedIndex = 0
            End If
        Else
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

    ''' <summary>
    ''' The same switch as IndividualApproverRadioButton_CheckedChanged, keyed on the group radio
    ''' button. Unchecking it checks the individual button and blanks the group list.
    ''' </summary>
    Protected Sub GroupApprovalRadioButton_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupApprovalRadioButton.CheckedChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If GroupApprovalRadioButton.Checked Then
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

    ''' <summary>
    ''' Resets the approval form, drops the session keys that hold the selected approval and its
    ''' page, then reloads the page with a redirect.
    ''' </summary>
    Protected Sub ClearFields()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Sequence.SelectedIndex = 0
        ' Selecting index 0 first means the blanked text belongs to the first Sequence entry, so
        ' that option's own text is overwritten rather than a new entry added.
        Sequence.SelectedItem.Text = ""
        ApprovalDeadline.Text = ""
        DecisionDate.Text = ""
        ActualApprover.Text = ""
        Comments.Text = ""
        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            ' The group, approver and rejection lists are each cleared down to a single blank
            ' entry. ApprovalPhase is only cleared, and ApprovalStatus only gains an added entry,
            ' with whatever sits at index 0 blanked.
            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            ApprovalGroup.Items(0).Text = ""
        End If
        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            ApprovalPhase.Items.Clear()
        End If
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
        ' These disables are followed by enables further down that set ApproverName and
        ' ApprovalGroup back to True, so those two end up enabled.
        DeleteApproval.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        RejectionReason.Enabled = False
        ApproverName.Enabled = False
        ApprovalGroup.Enabled = False
        SaveApproval.Text = CType(Application.Item(Session("Language") & " Save"), String)
        ' Record Locking
        Session.Remove("RecordLockPurchaseOrderApprovalID")
        ' Removing these keys drops the selected approval, its original status, the highlighted
        ' grid row and the saved page index, so the reload starts with nothing selected.
        Session.Remove("PurchaseOrderApprovalOriginalStatus")
        Session.Remove("HighlightedPurchaseOrderApprovalsDatagridID")
        Session.Remove("PurchaseOrderApprovalsPageIndex")
        Session.Remove("IsPurchaseOrderApprover")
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

        ' The redirect to the same page discards this request's control state and rebuilds the
        ' form from a fresh load.
        Response.Redirect("PurchaseOrderApprovals.aspx")

ErrorHandler:

    End Sub

    Protected Sub ClearApproval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearApproval.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ClearFields()

ErrorHandler:
    End Sub

    ''' <summary>
    ''' First step of a two-step delete: the button becomes a localized "Are you sure?" prompt and
    ''' disables itself, while Yes and No become available to settle it.
    ''' </summary>
    Protected Sub DeleteApproval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteApproval.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' A missing LoggedIn key is treated as an expired session and sends the user to the login
        ' page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteApproval.Text = CType(Application.Item(Session("Language") & " Are you sure?"), String)
        DeleteApproval.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the delete prompt by disabling Yes and No and restoring the Delete caption. The
    ''' button stays disabled, and the page is then reloaded by redirect.
    ''' </summary>
    Protected Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Yes.Enabled = False
        No.Enabled = False
        DeleteApproval.Text = CType(Application.Item(Session("Language") & " Delete"), String)
        DeleteApproval.Enabled = False
        Response.Redirect("PurchaseOrderApprovals.aspx")

ErrorHandler:
    End Sub

End Class
