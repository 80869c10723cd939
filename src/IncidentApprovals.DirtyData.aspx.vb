' Keeps an incident approval form's entries across postbacks by copying control values into
' session keys and writing them back, and also resets or deletes the current approval.
' SaveDirtyData writes the form into session keys, RestoreDirtyData reads part of them back into
' the controls, and ClearDirtyData removes them along with the record-lock key. Clearing and
' deleting both call ClearDirtyData before ClearFields, because ClearFields ends by redirecting to
' the page itself. Deletion takes two clicks: DeleteApproval enables Yes and No, and Yes removes
' the approval and its notification, escalation and SLA rows. Every method uses one pattern: when
' the session's Tracing value is "False", a runtime error jumps to the ErrorHandler label just
' before End Sub and the method returns without reporting it; otherwise the error propagates.
Partial Class IncidentApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the form into session before enabling the approver list, so the values entered so far
    ''' can be restored later.
    ''' </summary>
    Private Sub IndividualAprroverRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
        SaveDirtyData()

        ApproverName.Enabled = True

ErrorHandler:
      

    End Sub
    ''' <summary>
    ''' Only enables the group list; unlike the individual-approver handler, it writes nothing to
    ''' session.
    ''' </summary>
    Private Sub GroupApprovalRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
           
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
       
        ApprovalGroup.Enabled = True

ErrorHandler:
     
    End Sub

    Private Sub ClearApproval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearApproval.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' ClearDirtyData must run first because ClearFields ends with a redirect, so a call placed
        ' after it would not be reached.
        ClearDirtyData()
        ClearFields()

ErrorHandler:
      
    End Sub

#Region "Data Persistence"
    ''' <summary>
    ''' Removes every key that SaveDirtyData writes, plus the SLA value and
    ''' RecordLockIncidentApprovalID. After this, RestoreDirtyData finds nothing and leaves the
    ''' controls as they are.
    ''' </summary>
    Private Sub ClearDirtyData()
           
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
        Session.Remove("IncidentApprovalsApprovalPhase")
        Session.Remove("IncidentApprovalsApprovalStatus")
        Session.Remove("IncidentApprovalsSequence")
        Session.Remove("IncidentApprovalsActualApprover")
        Session.Remove("IncidentApprovalsApprovalDeadline")
        Session.Remove("IncidentApprovalsDecisionDate")
        Session.Remove("IncidentApprovalsSLA")
        Session.Remove("IncidentApprovalsDBID")
        Session.Remove("IncidentApprovalsSubmitter")
        Session.Remove("IncidentApprovalsCreateDate")
        Session.Remove("IncidentApprovalsLastModifiedDate")
        Session.Remove("IncidentApprovalsLastModifiedBy")
        Session.Remove("IncidentApprovalsComments")
        Session.Remove("IncidentApprovalsRejectionReason")
        Session.Remove("IncidentApprovalsApprovalGroup")
        Session.Remove("IncidentApprovalsApproverName")
        Session.Remove("IncidentApprovals.IndividualApproverRadioButton")
        Session.Remove("IncidentApprovals.GroupApprovalRadioButton")
        Session.Remove("RecordLockIncidentApprovalID")

ErrorHandler:
     
    End Sub

    ''' <summary>
    ''' Copies each control's current value into its own session key, replacing any earlier value.
    ''' Lists are stored as the selected item's text, not its value. A list with nothing selected
    ''' leaves its earlier key untouched, so an older value can survive.
    ''' </summary>
    Private Sub SaveDirtyData()
           
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            Session.Remove("IncidentApprovalsApprovalPhase")
            Session.Add("IncidentApprovalsApprovalPhase", ApprovalPhase.SelectedItem.Text)
        End If

        If Not IsNothing(RejectionReason.SelectedItem) Then
            Session.Remove("IncidentApprovalsRejectionReason")
            Session.Add("IncidentApprovalsRejectionReason", RejectionReason.SelectedItem.Text)
        End If

        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            Session.Remove("IncidentApprovalsApprovalGroup")
            Session.Add("IncidentApprovalsApprovalGroup", ApprovalGroup.SelectedItem.Text)
        End If

        If Not IsNothing(ApproverName.SelectedItem) Then
            Session.Remove("IncidentApprovalsApproverName")
            Session.Add("IncidentApprovalsApproverName", ApproverName.SelectedItem.Text)
        End If

        ' Each radio flag is removed first and added back only when its button is checked, so a
        ' missing key means unchecked. For example, after switching from individual to group
        ' approval, only the group flag remains.
        Session.Remove("IncidentApprovals.IndividualApproverRadioButton")
        If IndividualApprover.Checked Then
            Session.Add("IncidentApprovals.IndividualApproverRadioButton", "Checked")
        End If

        Session.Remove("IncidentApprovals.GroupApprovalRadioButton")
        If GroupApproval.Checked Then
            Session.Add("IncidentApprovals.GroupApprovalRadioButton", "Checked")
        End If

        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            Session.Remove("IncidentApprovalsApprovalStatus")
            Session.Add("IncidentApprovalsApprovalStatus", ApprovalStatus.SelectedItem.Text)
        End If

        If Not IsNothing(Sequence.SelectedItem) Then
            Session.Remove("IncidentApprovalsSequence")
            Session.Add("IncidentApprovalsSequence", Sequence.SelectedItem.Text)
        End If

        ' These guards test Text rather than a selection, so each text field is written whenever
        ' Text is not Nothing, including when it is an empty string.
        If Not IsNothing(ActualApprover.Text) Then
            Session.Remove("IncidentApprovalsActualApprover")
            Session.Add("IncidentApprovalsActualApprover", ActualApprover.Text)
        End If

        If Not IsNothing(ApprovalDeadline.Text) Then
            Session.Remove("IncidentApprovalsApprovalDeadline")
            Session.Add("IncidentApprovalsApprovalDeadline", ApprovalDeadline.Text)
        End If

        If Not IsNothing(DecisionDate.Text) Then
            Session.Remove("IncidentApprovalsDecisionDate")
            Session.Add("IncidentApprovalsDecisionDate", DecisionDate.Text)
        End If

        If Not IsNothing(Comments.Text) Then
            Session.Remove("IncidentApprovalsComments")
            Session.Add("IncidentApprovalsComments", Comments.Text)
        End If

        If Not IsNothing(DBID.Text) Then
            Session.Remove("IncidentApprovalsDBID")
            Session.Add("IncidentApprovalsDBID", DBID.Text)
        End If

        If Not IsNothing(Submitter.Text) Then
            Session.Remove("IncidentApprovalsSubmitter")
            Session.Add("IncidentApprovalsSubmitter", Submitter.Text)
        End If

        If Not IsNothing(CreateDate.Text) Then
            Session.Remove("IncidentApprovalsCreateDate")
            Session.Add("IncidentApprovalsCreateDate", CreateDate.Text)
        End If

        If Not IsNothing(LastModifiedDate.Text) Then
            Session.Remove("IncidentApprovalsLastModifiedDate")
            Session.Add("IncidentApprovalsLastModifiedDate", LastModifiedDate.Text)
        End If

        If Not IsNothing(LastModifiedBy.Text) Then
            Session.Remove("IncidentApprovalsLastModifiedBy")
            Session.Add("IncidentApprovalsLastModifiedBy", LastModifiedBy.Text)
        End If

ErrorHandler:
     
    End Sub


    ''' <summary>
    ''' Writes saved values back into the controls for the keys that are present; a missing key
    ''' leaves its control as it is. Approval group, approver name, rejection reason, DBID and the
    ''' radio flags are saved but not read back here.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
        ' Unlike the two lists below, Sequence gets no placeholder item, so it must already hold
        ' at least one item. If it holds none, the error ends the method (with tracing off) and
        ' none of the later fields are restored.
        If Not IsNothing(Session("IncidentApprovalsSequence")) Then
            Sequence.SelectedIndex = 0
            Sequence.SelectedItem.Text = Session("IncidentApprovalsSequence")
        End If

        ' The list is not searched for the saved text. Instead, item 0 is selected and renamed to
        ' that text. For example, a saved phase "B" on a list whose first item reads "A" shows "B"
        ' selected, and the other items stay unchanged. The blank placeholder gives an emptied
        ' list an item 0 to rename.
        If Not IsNothing(Session("IncidentApprovalsApprovalPhase")) Then
            If (ApprovalPhase.Items.Count < 1) Then
                ApprovalPhase.Items.Add(" ")
            End If
            ApprovalPhase.SelectedIndex = 0
            ApprovalPhase.SelectedItem.Text = Session("IncidentApprovalsApprovalPhase")
        End If

        If Not IsNothing(Session("IncidentApprovalsApprovalStatus")) Then
            If (ApprovalStatus.Items.Count < 1) Then
                ApprovalStatus.Items.Add(" ")
            End If
            ApprovalStatus.SelectedIndex = 0
            ApprovalStatus.SelectedItem.Text = Session("IncidentApprovalsApprovalStatus")
        End If

        If Not IsNothing(Session("IncidentApprovalsActualApprover")) Then
            ActualApprover.Text = Session("IncidentApprovalsActualApprover")
        End If

        If Not IsNothing(Session("IncidentApprovalsApprovalDeadline")) Then
            ApprovalDeadline.Text = Session("IncidentApprovalsApprovalDeadline")
        End If

        If Not IsNothing(Session("IncidentApprovalsDecisionDate")) Then
            DecisionDate.Text = Session("IncidentApprovalsDecisionDate")
        End If

        If Not IsNothing(Session("IncidentApprovalsComments")) Then
            Comments.Text = Session("IncidentApprovalsComments")
        End If

        If Not IsNothing(Session("IncidentApprovalsCreateDate")) Then
            CreateDate.Text = Session("IncidentApprovalsCreateDate")
        End If

        If Not IsNothing(Session("IncidentApprovalsSubmitter")) Then
            Submitter.Text = Session("IncidentApprovalsSubmitter")
        End If

        If Not IsNothing(Session("IncidentApprovalsLastModifiedDate")) Then
            LastModifiedDate.Text = Session("IncidentApprovalsLastModifiedDate")
        End If

        If Not IsNothing(Session("IncidentApprovalsLastModifiedBy")) Then
            LastModifiedBy.Text = Session("IncidentApprovalsLastModifiedBy")
        End If

ErrorHandler:
     
    End Sub

#End Region

    ''' <summary>
    ''' Resets the form to a blank state for a new approval, drops the grid and approver session
    ''' state, and reloads the page.
    ''' </summary>
    Private Sub ClearFields()
           
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Sequence keeps its items; only the first item is selected and blanked.
        Sequence.SelectedIndex = 0
        Sequence.SelectedItem.Text = ""
        ApprovalDeadline.Text = ""
        DecisionDate.Text = ""
        ActualApprover.Text = ""
        Comments.Text = ""

        ' Each list that has a selection is emptied and given one blank item, so code that reads
        ' item 0 still finds one. A list with no selection is left as it is. ApprovalPhase is only
        ' emptied; RestoreDirtyData adds a placeholder to it when needed.
        If Not IsNothing(ApprovalGroup.SelectedItem) Then
            ApprovalGroup.Items.Clear()
            ApprovalGroup.Items.Add(" ")
            ApprovalGroup.Items(0).Text = ""
        End If


        If Not IsNothing(ApprovalPhase.SelectedItem) Then
            ApprovalPhase.Items.Clear()
        End If

        If Not IsNothing(ApprovalStatus.SelectedItem) Then
            ApprovalStatus.Items.Clear()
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
        DBID.Text = ""
        Submitter.Text = ""
        CreateDate.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""

        ' ApproverName and ApprovalGroup are disabled here and enabled again further down, so both
        ' end up enabled; the delete, confirm and rejection controls stay disabled.
        DeleteApproval.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        RejectionReason.Enabled = False
        ApproverName.Enabled = False
        ApprovalGroup.Enabled = False
        ' The caption is read from application state under the language name followed by " Save".
        ' For example, a Language of X looks up the key "X Save".
        SaveApproval.Text = Application(Session("Language") & " Save")


        ' Clears the stored original status, the highlighted grid row, the grid page index and the
        ' approver flag, so none of them carries over to the blank form.
        Session.Remove("IncidentApprovalOriginalStatus")

        Session.Remove("HighlightedIncidentApprovalsDatagridID")
        Session.Remove("IncidentApprovalsPageIndex")
        Session.Remove("IsIncidentApprover")

        IndividualApprover.Enabled = True
        GroupApproval.Enabled = True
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

        ' Redirect ends the current response, so callers must finish their own work, such as
        ' removing session keys, before calling this method.
        Response.Redirect("IncidentApprovals.aspx")

ErrorHandler:
      

    End Sub


    ''' <summary>
    ''' First step of deletion: it turns this button into a localized confirmation prompt and
    ''' enables Yes and No. Nothing is deleted here.
    ''' </summary>
    Private Sub DeleteApproval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteApproval.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
        ' A session without LoggedIn is sent to the login page with the timeout flag set.
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteApproval.Text = Application(Session("Language") & " Are you sure?")
        DeleteApproval.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
ErrorHandler:
           
    End Sub


    ''' <summary>
    ''' Second step of deletion: it removes the approval whose ID is shown in DBID, then its
    ''' dependent rows, and finally resets the form.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
            
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim ApprovalID As Object
        ApprovalID = DBID.Text

        ' An empty or non-numeric DBID ends the method without deleting anything. Only a parsed
        ' whole number reaches the filter text; for example, "42" produces the filter "ApprovalID=
        ' 42".
        If DBID.Text = "" Then
            Exit Sub
        End If

        Dim ApprovalNumber As Long
        If Not Long.TryParse(DBID.Text, ApprovalNumber) Then
            Exit Sub
        End If
        ApprovalID = ApprovalNumber

        Dim bSuccess As Boolean

        Dim MyBizClass As Object
        ' Each call creates a late-bound object from a ProgID, passes a table name, a filter and
        ' the caller's login type, login ID and session ID, and then drops the object. The
        ' approval row goes through one ProgID and the related rows through another.
        MyBizClass = CreateObject("BizClass.NET")
        'delete the approval
        bSuccess = MyBizClass.EADelete("Approval", "ApprovalID= " & ApprovalID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizClass = Nothing
        'delete any notifications
        MyBizClass = CreateObject("EasyAccess.biz")
        ' Related rows are matched on module name 'Approval' together with the same numeric ID, so
        ' rows that belong to other modules with the same ID are kept.
        bSuccess = MyBizClass.EADelete("NotificationAudit", "EAModule = 'Approval' and EAModuleID= " & ApprovalID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizClass = Nothing
        'delete any escalations
        MyBizClass = CreateObject("EasyAccess.biz")
        bSuccess = MyBizClass.EADelete("EscalationAudit", "EAModule = 'Approval' and EAModuleID= " & ApprovalID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizClass = Nothing
        'delete any SLAMeasurement records
        MyBizClass = CreateObject("EasyAccess.biz")
        bSuccess = MyBizClass.EADelete("SLAMeasurement", "EAModule = 'Approval' and EAModuleID= " & ApprovalID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBizClass = Nothing

        ' Same order as in ClearApproval_Click: the session keys are removed first, then
        ' ClearFields runs, and it ends with a redirect.
        ClearDirtyData()
        ClearFields()

        Yes.Enabled = False
        No.Enabled = False
        DeleteApproval.Text = Application(Session("Language") & " Delete")
        DeleteApproval.Enabled = False
        Response.Redirect("IncidentApprovals.aspx")
ErrorHandler:
       
    End Sub

End Class
