Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.DBNull
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports ADODB
Imports System.Web.Security
Imports System.Globalization

Partial Public Class ServiceRequestPurchaseOrderApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Validates the form in one ElseIf chain so only the first failing check is reported, builds
    ''' NewApprovalValues as "Column = value" text at fixed slots, inserts or updates the approval
    ''' according to DBID, runs the notification checks, recomputes the purchase order's overall
    ''' approval status from all its approvals, and redirects back to this page.
    ''' </summary>
    Protected Sub SaveApproval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveApproval.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Slots 0 to 255; only some are filled below and the rest stay Nothing, so slot numbers
        ' must stay fixed when editing.
        Dim NewApprovalValues(255) As Object
        Dim NewApprovalID As Object
        Dim objbiz
        Dim Leader As String
        Dim strModifiedByName As String

        ' Only this first branch exits explicitly; the later ones need no Exit Sub because the
        ' save sits in the final Else.
        If Trim(Comments.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Approval Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf IndividualApproverRadioButton.Checked = False And GroupApprovalRadioButton.Checked = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select either an Individual Approval or Group Approval.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        ElseIf (Trim(ApprovalDeadline.Text) <> "") And (Not IsDate(ApprovalDeadline.Text)) Then
            'If ApprovalDeadline date is entered, it can not be a string, it must be a Date
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Approval Deadline Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        ElseIf IsNothing(ApprovalStatus.SelectedItem) = False AndAlso Trim(ApprovalStatus.SelectedItem.Text) = "" Then
            ' Trim turns FillList's " " entry into "", so choosing the blank status is caught
            ' here.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Approval Status") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        ElseIf IndividualApproverRadioButton.Checked = True AndAlso IsNothing(ApproverName.SelectedItem) = False AndAlso Trim(ApproverName.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Individual Approver.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        ElseIf GroupApprovalRadioButton.Checked = True AndAlso IsNothing(ApprovalGroup.SelectedItem) = False AndAlso Trim(ApprovalGroup.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select the Approval Group.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' Single quotes are doubled so the value stays inside its quoted literal; the same
            ' Replace is used for each text column below.
            NewApprovalValues(0) = "Sequence = '" & Replace(Sequence.SelectedItem.Text, "'", "''") & "'"

            If IsNothing(ApprovalStatus.SelectedItem) = False Then
                If ApprovalStatus.SelectedItem.Text <> " " Then
                    NewApprovalValues(1) = "Status = '" & Replace(ApprovalStatus.SelectedItem.Text, "'", "''") & "'"
                Else
                    NewApprovalValues(1) = "Status = 'Pending Approval'"
                End If
            End If

            ' Decision fields are stamped only on a change into Approved or Rejected; for example
            ' "Pending Approval" changed to "Approved" sets DecidedBy and DecisionDate, while
            ' saving again with "Approved" unchanged leaves both as stored.
            If (Session("PurchaseOrderApprovalOriginalStatus") <> (ApprovalStatus.SelectedItem.Text)) And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
                NewApprovalValues(3) = "DecidedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            End If

            If (Trim(ApprovalDeadline.Text).Length <> 0) Then
                Leader = ""
                ' Year, Month and the rest parse the text the IsDate check accepted and rebuild it
                ' as year-month-day hour:minute:second without zero padding, so 9:07:03 becomes
                ' "9:7:3".
                Leader = "" & Year(ApprovalDeadline.Text) & "-" & Month(ApprovalDeadline.Text) & "-" & Microsoft.VisualBasic.DateAndTime.Day(ApprovalDeadline.Text) & " " & Microsoft.VisualBasic.DateAndTime.Hour(ApprovalDeadline.Text) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(ApprovalDeadline.Text) & ":" & Microsoft.VisualBasic.DateAndTime.Second(ApprovalDeadline.Text) & ""
                NewApprovalValues(4) = "ApprovalDeadline = '" & Trim(Leader) & "'"
            Else
                ' Clearing the deadline box clears the stored deadline rather than keeping the old
                ' one.
                NewApprovalValues(4) = "ApprovalDeadline = NULL"
            End If

            If (Session("PurchaseOrderApprovalOriginalStatus") <> (ApprovalStatus.SelectedItem.Text)) And (ApprovalStatus.SelectedItem.Text = "Approved" Or ApprovalStatus.SelectedItem.Text = "Rejected") Then
                Leader = ""
                Dim dtNow As Date = Now
                Leader = "" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow) & ""
                NewApprovalValues(5) = "DecisionDate = '" & Trim(Leader) & "'"
            End If
            ' The validation above ensures one button is checked, so an unchecked Individual means
            ' Group.
            If IndividualApproverRadioButton.Checked Then
                NewApprovalValues(6) = "ApprovalType = 'Individual'"
            Else
                NewApprovalValues(6) = "ApprovalType = 'Group'"
            End If
            NewApprovalValues(7) = "Comments = '" & Replace(Comments.Text, "'", "''") & "'"
            ' Approver and group columns are both written whatever the type, so a group approval
            ' still saves the selected approver unless the blank entry is chosen, which stores
            ' NULL.
            If IsNothing(ApproverName.SelectedItem) = False Then
                If ApproverName.SelectedItem.Text <> " " Then
                    NewApprovalValues(8) = "ApproverName = '" & Replace(ApproverName.SelectedItem.Text, "'", "''") & "'"
                Else
                    NewApprovalValues(8) = "ApproverName = NULL"
                End If
            End If
            If IsNothing(ApprovalGroup.SelectedItem) = False Then
                If ApprovalGroup.SelectedItem.Text <> " " Then
                    NewApprovalValues(9) = "ApprovalGroup = '" & Replace(ApprovalGroup.SelectedItem.Text, "'", "''") & "'"
                Else
                    NewApprovalValues(9) = "ApprovalGroup = NULL"
                End If
            End If

            If IsNothing(RejectionReason.SelectedItem) = False Then
                If RejectionReason.SelectedItem.Text <> " " Then
                    NewApprovalValues(10) = "RejectionReason = '" & Replace(RejectionReason.SelectedItem.Text, "'", "''") & "'"
                Else
                    NewApprovalValues(10) = "RejectionReason = NULL"
                End If
            End If

            NewApprovalValues(13) = "EAModule = 'PurchaseOrder'"
            ' EAModuleID is written unquoted, as a number taken from the session's purchase order
            ' ID.
            NewApprovalValues(14) = "EAModuleID = " & Replace(Session("RecordLockPurchaseOrderID"), "'", "''") & ""
            ' For a rejection slot 15 is set to an empty string; on a new record the CreateDate
            ' assignment below overwrites it.
            If ApprovalStatus.SelectedItem.Text = "Rejected" Then
                NewApprovalValues(15) = ""
            End If

            'New Creatdate and Submitter code
            If DBID.Text = "" Then
                Dim dtNow As Date = Now
                If Trim(CStr(Now())).Length <> 0 And IsDate(Now()) Then
                    Leader = ""
                    Leader = "" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow) & ""
                    NewApprovalValues(15) = "CreateDate = '" & Trim(Leader) & "'"
                End If

                ' Leader is rebuilt from the same dtNow, so a new record gets identical CreateDate
                ' and LastModifiedDate.
                Leader = ""
                Leader = "" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow) & ""
                NewApprovalValues(16) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                NewApprovalValues(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

                NewApprovalValues(18) = "LastModifiedDate = '" & Trim(Leader) & "'"
            Else
                ' Updates touch only the last-modified pair; the Submitter and CreateDate slots
                ' stay Nothing.
                Leader = ""
                Dim dtNow As Date = Now
                Leader = "" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.DateAndTime.Day(dtNow) & " " & Microsoft.VisualBasic.DateAndTime.Hour(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Minute(dtNow) & ":" & Microsoft.VisualBasic.DateAndTime.Second(dtNow) & ""
                NewApprovalValues(17) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                NewApprovalValues(18) = "LastModifiedDate = '" & Trim(Leader) & "'"

            End If
            ' Model carries the login ID into EAUpdate's fourth argument.
            Dim Model As String = Session("LoginID")

            If Trim(DBID.Text) = "" Then
                ' Create an instance of our component
                objbiz = CreateObject("EasyAccess.biz")

                ' Call the EASave method and give it the 
                ' required information to create a new record.
                ' This returns the new record ID.
                NewApprovalID = objbiz.EASave("Approval", "ApprovalID", NewApprovalValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

                objbiz = Nothing

                ' The returned ID replaces the empty DBID, so the notification checks and the
                ' session key below use the new approval.
                DBID.Text = NewApprovalID
                WorklogLabel.Text = Application.Item(Session("Language") & " Approval") & " " & NewApprovalID & Application.Item(Session("Language") & " For PurchaseOrder") & " " & Session("RecordLockPurchaseOrderID")
            Else
                Dim uwhere As Object
                Dim x1 As Object
                ' The ID is parsed with the invariant culture before it goes into the filter; text
                ' that is not a whole number raises an error, which ends the click at ErrorHandler
                ' when tracing is "False".
                Dim ApprovalIDValue As Long = Long.Parse(Trim(DBID.Text), NumberStyles.Integer, CultureInfo.InvariantCulture)
                uwhere = "ApprovalID = " & ApprovalIDValue.ToString(CultureInfo.InvariantCulture)
                x1 = DBID.Text

                objbiz = CreateObject("EasyAccess.biz")

                ' Call the objBiz EAUpdate method and give it the required
                ' information to update the record.
                NewApprovalID = objbiz.EAUpdate(x1, "Approval", uwhere, Model, NewApprovalValues, Session("LoginType"), Session("LoginID"), Session.SessionID)

                objbiz = Nothing

            End If
            Dim Change As Object

            ' Change is the approval ID, new or existing, once the save branch has run.
            Change = DBID.Text
            strModifiedByName = Session("LoginID")

            Dim ExistNotification As Boolean
            objbiz = CreateObject("EasyAccess.biz")
            ' Notification criteria are checked twice for the approval, first under module
            ' "Approval" and then under "Approval, PurchaseOrder"; the purchase order itself is
            ' checked only after its status update.
            ExistNotification = objbiz.CheckNotificationCriteria(Change, strModifiedByName, "Approval", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objbiz = Nothing
            objbiz = CreateObject("EasyAccess.biz")
            ExistNotification = objbiz.CheckNotificationCriteria(Change, strModifiedByName, "Approval, PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objbiz = Nothing
            Dim ApprovalStatusVar As String
            ' The rollup starts at Approved. The first pass lowers it to Pending Approval if any
            ' non-null status is not Approved; the second sets Rejected if any is Rejected.
            ' Example: Approved, Pending Approval, Rejected gives Rejected; Approved, Approved
            ' gives Approved; null statuses are ignored.
            ApprovalStatusVar = "Approved"
            Dim EAObject As Object
            Dim PurchaseOrder As ADODB.Recordset = New ADODB.Recordset
            EAObject = CreateObject("EasyAccess.biz")
            PurchaseOrder = EAObject.EAGet("Approval", "ApprovalID, Status", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 99999, "ApprovalID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not (PurchaseOrder.EOF) Then PurchaseOrder.MoveFirst()
            While PurchaseOrder.EOF <> True
                If Not IsDBNull(PurchaseOrder.Fields("Status").Value) Then
                    If PurchaseOrder.Fields("Status").Value <> "Approved" Then
                        ApprovalStatusVar = "Pending Approval"
                    End If
                End If
                PurchaseOrder.MoveNext()
            End While
            ' Rewinds so the second pass sees every row again.
            PurchaseOrder.MoveFirst()
            While PurchaseOrder.EOF <> True
                If Not IsDBNull(PurchaseOrder.Fields("Status").Value) Then
                    If PurchaseOrder.Fields("Status").Value = "Rejected" Then
                        ApprovalStatusVar = "Rejected"
                    End If
                End If
                PurchaseOrder.MoveNext()
            End While
            PurchaseOrder.Close()
            EAObject = Nothing
            EAObject = CreateObject("EasyAccess.biz")
            ' The rolled-up value is written to the purchase order row this approval belongs to.
            NewApprovalID = EAObject.EASQL("Update PurchaseOrder Set ApprovalStatus = '" & ApprovalStatusVar & "' Where PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
            EAObject = Nothing

            Dim strNotificationID = Session("RecordLockPurchaseOrderID")

            objbiz = CreateObject("EasyAccess.biz")
            ' Uses the purchase order ID, so the purchase order's own criteria see the new
            ' ApprovalStatus.
            ExistNotification = objbiz.CheckNotificationCriteria(strNotificationID, strModifiedByName, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objbiz = Nothing

            ' Storing the ID makes Page_Load reload this approval after the redirect.
            Session.Remove("RecordLockPurchaseOrderApprovalID")
            Session.Add("RecordLockPurchaseOrderApprovalID", DBID.Text)

            ' The redirect is a fresh request, so Page_Load takes its first-request branch and
            ' refills everything.
            Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
        End If

' The handler is empty, so a trapped error ends the click silently; writes made before the error
' stay in place.
ErrorHandler:
    End Sub

End Class
