' Shows the approval records of one purchase order in a data grid and handles the page's buttons
' and approval-entry controls. BindData reads the purchase order id from session, asks a
' late-bound business object for matching Approval rows, copies the returned ADO recordset into a
' DataSet and binds it to grid columns built in code, then fills the paging and count labels. The
' radio-button handlers keep group and individual approver entry mutually exclusive, and
' ClearFields empties the entry form and drops the approval's session keys before reloading the
' page. Deletion takes two clicks: DeleteApproval arms the Yes and No buttons, and No disarms
' them. Most handlers share one error pattern, keyed off the "Tracing" session value.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Mail.MailMessage
Imports System.Web.Mail.SmtpMail

Partial Public Class ServiceRequestPurchaseOrderApprovals : Inherits System.Web.UI.Page



    ''' <summary>
    ''' Builds the approvals grid for the purchase order named by
    ''' Session("RecordLockPurchaseOrderID") and sets the page and count labels to match. It returns
    ''' without binding when that id is absent or not numeric.
    ''' </summary>
    Sub BindData()

        ' The handler is installed only when tracing is "False"; otherwise errors propagate as
        ' ordinary exceptions to the caller.
        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Dim OLEDBAdapter As OleDbDataAdapter
        Dim objDataset As DataSet
        Dim TotalRecords As Object
        Dim objRecordSet As New ADODB.Recordset()
        Dim objBizObject As Object
        Dim objBizObjectID As Object
        objBizObjectID = Session("RecordLockPurchaseOrderID")
        ' The id is concatenated straight into the filter text below, so anything non-numeric is
        ' turned away here.
        If objBizObjectID Is Nothing Then
            Exit Sub
        End If
        If Not IsNumeric(objBizObjectID) Then
            Exit Sub
        End If

        objBizObject = CreateObject("EasyAccess.biz")

        ' Asks for every column of Approval rows whose EAModuleID is this purchase order and whose
        ' EAModule is 'PurchaseOrder', newest ApprovalID first, passing the caller's login type,
        ' login id and session id along.
        objRecordSet = objBizObject.EAGet("Approval", "*", _
        "EAModuleID= " & objBizObjectID & " And EAModule = 'PurchaseOrder'", 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        TotalRecords = objRecordSet.RecordCount
        OLEDBAdapter = New OleDbDataAdapter()
        objDataset = New DataSet()
        ' Fill accepts an ADO recordset and copies its rows into a DataSet table named "Results";
        ' that table is the one bound later as Tables(0).
        OLEDBAdapter.Fill(objDataset, objRecordSet, "Results")

        ' Columns are added in code on every bind, so they are cleared first to keep repeated
        ' binds from stacking duplicate columns.
        DataGrid1.Columns.Clear()

        ' Create Buttons
        Dim selectColumn As New ButtonColumn
        ' Header texts come from Application entries keyed by language plus a suffix, e.g.
        ' Language "English" reads the key "English ID". The CommandName reaches the grid's
        ' ItemCommand event when an ApprovalID link is clicked.
        With selectColumn
            .HeaderText = Application.Item(Session("Language") & " ID")
            .DataTextField = "ApprovalID"
            .CommandName = "ApprovalID_Click"
            .ItemStyle.ForeColor = Color.Blue
        End With
        DataGrid1.Columns.Add(selectColumn)

        Dim GroupNameColumn As New BoundColumn
        With GroupNameColumn
            .HeaderText = Application.Item(Session("Language") & " Group")
            .DataField = "ApprovalGroup"
        End With
        DataGrid1.Columns.Add(GroupNameColumn)

        Dim ApproverNameColumn As New BoundColumn
        With ApproverNameColumn
            .HeaderText = Application.Item(Session("Language") & " Name")
            .DataField = "ApproverName"
        End With
        DataGrid1.Columns.Add(ApproverNameColumn)

        Dim SequenceColumn As New BoundColumn
        With SequenceColumn
            .HeaderText = Application.Item(Session("Language") & " Sequence")
            .DataField = "Sequence"
        End With
        DataGrid1.Columns.Add(SequenceColumn)

        Dim StatusColumn As New BoundColumn
        With StatusColumn
            .HeaderText = Application.Item(Session("Language") & " Status")
            .DataField = "Status"
        End With
        DataGrid1.Columns.Add(StatusColumn)

        Dim ApprovalDeadlineColumn As New BoundColumn
        With ApprovalDeadlineColumn
            .HeaderText = Application.Item(Session("Language") & " Deadline")
            .DataField = "ApprovalDeadline"
        End With
        DataGrid1.Columns.Add(ApprovalDeadlineColumn)

        Dim DecidedByColumn As New BoundColumn
        With DecidedByColumn
            .HeaderText = Application.Item(Session("Language") & " Decision Maker")
            .DataField = "DecidedBy"
        End With
        DataGrid1.Columns.Add(DecidedByColumn)

        Dim DecisionDateColumn As New BoundColumn
        With DecisionDateColumn
            .HeaderText = Application.Item(Session("Language") & " Decision Date")
            .DataField = "DecisionDate"
        End With
        DataGrid1.Columns.Add(DecisionDateColumn)


        DataGrid1.DataSource = objDataset.Tables(0)
        DataGrid1.DataBind()

        Dim numStart As Integer
        Dim numEnd As Integer

        ' No rows: both the grid and the page label are hidden.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            ' When the stored search criteria starts with "1=2", the count label is left blank
            ' instead of showing the no-approvals message.
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Approvals for this PurchaseOrder")
                NumFoundLabel.ForeColor = Color.White
            End If
        Else
            'Find out what is the number of the first item displayed on the present DataGrid1 page
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & Application.Item(Session("Language") & " of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White

            DataGrid1.Visible = True

            ' Numbering assumes ten rows per grid page. On page index 2 with 7 rows shown,
            ' numStart = 3*10-9 = 21 and numEnd = 21+7-1 = 27, so the label reads "21- 27 of" the
            ' recordset's RecordCount.
            numStart = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            numEnd = numStart + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & numStart & "- " & numEnd & " " & Application.Item(Session("Language") & " of") & " " & TotalRecords & " " & Application.Item(Session("Language") & " Approvals Found")
            NumFoundLabel.ForeColor = Color.White
        End If

        ' Reached only on success; the error path jumps past this cleanup.
        OLEDBAdapter.Dispose()

        objBizObject = Nothing

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' Writes the failure to the page trace when tracing is on. Otherwise it re-raises it as a
        ' custom error (vbObjectError + 512) naming the module and procedure and carrying the
        ' original number and description.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure BindData in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".BindData", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' These navigation buttons each just redirect to another page and do no work of their own.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
    End Sub

    Private Sub WorklogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorklogButton.Click
        Response.Redirect("ServiceRequestPurchaseOrderAttachments.aspx")
    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    ''' <summary>
    ''' The redirect is wrapped in the same error pattern as the other handlers, so a failure is
    ''' either traced or re-raised under this procedure's name.
    ''' </summary>
    Protected Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Response.Redirect("ChangePassword.aspx")

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure ChangePassword_Click in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".ChangePassword_Click", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Makes individual-approver entry the active mode and switches off group entry, or does the
    ''' reverse when unchecked. Setting the other radio button's Checked here does not raise its
    ''' CheckedChanged event, so the two handlers do not call each other.
    ''' </summary>
    Protected Sub IndividualApproverRadioButton_CheckedChanged( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles IndividualApproverRadioButton.CheckedChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        If IndividualApproverRadioButton.Checked Then
            GroupApprovalRadioButton.Checked = False
            ApprovalGroup.Enabled = False
            ApprovalGroupLabel.Enabled = False
            ApproverName.Enabled = True
            ApproverNameLabel.Enabled = True

            ' A non-null SelectedItem means the list has at least one entry, so Items(0) exists.
            ' That entry is overwritten with empty text and value and selected, so the disabled
            ' list posts back an empty choice.
            If (Not IsNothing(ApprovalGroup.SelectedItem)) Then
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
            If (Not IsNothing(ApproverName.SelectedItem)) Then
                ApproverName.Items(0).Text = ""
                ApproverName.Items(0).Value = ""
                ApproverName.SelectedIndex = 0
            End If
        End If

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure IndividualApproverRadioButton_CheckedChanged in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".IndividualApproverRadioButton_CheckedChanged", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Mirror of the individual-approver handler: checking group approval enables ApprovalGroup and
    ''' blanks and disables ApproverName, and unchecking does the opposite.
    ''' </summary>
    Protected Sub GroupApprovalRadioButton_CheckedChanged1( _
       ByVal sender As System.Object, ByVal e As System.EventArgs) _
       Handles GroupApprovalRadioButton.CheckedChanged

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        If GroupApprovalRadioButton.Checked Then
            IndividualApproverRadioButton.Checked = False
            ApprovalGroup.Enabled = True
            ApprovalGroupLabel.Enabled = True
            ApproverName.Enabled = False
            ApproverNameLabel.Enabled = False
            If (Not IsNothing(ApproverName.SelectedItem)) Then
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
            If (Not IsNothing(ApprovalGroup.SelectedItem)) Then
                ApprovalGroup.Items(0).Text = ""
                ApprovalGroup.Items(0).Value = ""
                ApprovalGroup.SelectedIndex = 0
            End If
        End If

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure GroupApprovalRadioButton_CheckedChanged1 in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".GroupApprovalRadioButton_CheckedChanged1", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Resets the approval entry form, forgets the selected approval's session state and reloads
    ''' the page.
    ''' </summary>
    Protected Sub ClearFields()

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' Sequence must hold at least one item; otherwise SelectedItem is Nothing and the next
        ' line fails into the error handler.
        Sequence.SelectedIndex = 0
        Sequence.SelectedItem.Text = ""
        ApprovalDeadline.Text = ""
        DecisionDate.Text = ""
        ActualApprover.Text = ""
        Comments.Text = ""

        ' Each list that has a selection is replaced by a single entry. Add(" ") sets both text
        ' and value to a space, and only the text is then emptied, so the value stays " ".
        If (Not IsNothing(ApprovalGroup.SelectedItem)) Then
            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            ApprovalGroup.Items(0).Text = ""
        End If

        If (Not IsNothing(ApprovalPhase.SelectedItem)) Then
            ApprovalPhase.Items.Clear()
            ApprovalPhase.Items.Add(" ")
            ApprovalPhase.Items(0).Text = ""
        End If

        If (Not IsNothing(ApprovalStatus.SelectedItem)) Then
            ApprovalStatus.Items.Clear()
            ApprovalStatus.Items.Add(" ")
            ApprovalStatus.Items(0).Text = ""
        End If

        If (Not IsNothing(ApproverName.SelectedItem)) Then
            ApproverName.Items.Clear()
            ApproverName.Items.Add(" ")
            ApproverName.Items(0).Text = ""
        End If

        If (Not IsNothing(RejectionReason.SelectedItem)) Then
            RejectionReason.Items.Clear()
            RejectionReason.Items.Add(" ")
            RejectionReason.Items(0).Text = ""
        End If

        ' Later assignments in this block win: ApproverName and ApprovalGroup are disabled here
        ' but re-enabled below, so both end up enabled.
        DeleteApproval.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        RejectionReason.Enabled = False
        ApproverName.Enabled = False
        ApprovalGroup.Enabled = False
        SaveApproval.Text = Application.Item(Session("Language") & " Save")
        ' These session removals outlive the redirect, so the reloaded page no longer has a locked
        ' approval, original status, highlighted row, page index or approver flag.
        Session.Remove("RecordLockPurchaseOrderApprovalID")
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
        ' Response.Redirect ends the current response and the browser requests the page again, so
        ' the control settings above do not carry over to the next request.
        Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure ClearFields in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".ClearFields", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Thin wrapper so the Clear button shares ClearFields and its redirect.
    ''' </summary>
    Protected Sub ClearApproval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearApproval.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ClearFields()

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure ClearApproval_Click in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".ClearApproval_Click", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

    Protected Sub DeleteApproval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteApproval.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        ' An expired session sends the user to the login page before any confirmation state is
        ' changed.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' First step of a two-click delete: the button turns into a localized prompt and is
        ' disabled, and Yes and No are enabled so the deletion must be confirmed or cancelled.
        DeleteApproval.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteApproval.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure DeleteApproval_Click in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".DeleteApproval_Click", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

    ''' <summary>
    ''' Cancels a pending delete by disabling Yes and No and restoring the Delete caption. The
    ''' redirect then reloads the page from scratch.
    ''' </summary>
    Protected Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo PROC_ERR
        End If

        Yes.Enabled = False
        No.Enabled = False
        DeleteApproval.Text = Application.Item(Session("Language") & " Delete")
        DeleteApproval.Enabled = False
        Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")

PROC_EXIT:

        Exit Sub

PROC_ERR:

        ' The following code was inserted by PVCS/Tracker.
        If Session("Tracing") = "True" Then
            Trace.Warn("Error", "Error: " & Err.Number & " (" & Err.Description & ") in procedure No_Click in Module " & Session("ModuleName"))
        Else
            Err.Raise(vbObjectError + 512, Session("ModuleName") & ".No_Click", "ASPError: Error: " & Err.Number & " (" & Err.Description & ")")
        End If
        ' End of code inserted by PVCS/Tracker.
        GoTo PROC_EXIT

    End Sub

End Class
