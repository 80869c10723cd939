' Code-behind handlers for the purchase order page that fill contact details from a chosen
' contact, run a two-step delete confirmation, and hand a requisition ID to the requisition page.
' The Delete button first switches into an "Are you sure?" state that enables Yes and No. Yes
' removes the order's dependent rows, attachment files and audit rows, then the order itself, and
' redirects. No restores the Delete button. Each handler checks the Tracing session flag to decide
' whether errors go to its ErrorHandler label, and most also redirect to login when the session
' has no LoggedIn value.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

    Protected Sub AttentionTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttentionTo.SelectedIndexChanged
        ' Only when Tracing is the string "False" are runtime errors trapped; any other value lets
        ' them surface unhandled.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim ds As DataSet
        Dim drContact As DataRow
        Dim sContactID As String
        ' Doubles apostrophes so the ID can sit inside a quoted SQL literal, e.g. O'B becomes
        ' O''B.
        sContactID = Replace(AttentionTo.SelectedItem.Value, "'", "''")
        Dim oBiz As Object = CreateObject("BizClass.NET")
        ' Fetches Contact rows whose ContactID matches the selected value, passing 1 and a
        ' descending ContactID order along with the caller's login type, login ID and session ID.
        ds = oBiz.EAGet("Contact", "*", "ContactID = '" & sContactID & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBiz = Nothing
        ' With no matching contact the address fields keep whatever they already showed.
        If ds.Tables(0).Rows.Count < 1 Then
            'If there is no contact record, exit the function
            ds.Dispose()
            Exit Sub
        Else
            drContact = ds.Tables(0).Rows(0)
            ' Each column is copied through ToString, so a null column arrives as an empty string
            ' and blanks the field.
            If Not IsDBNull(drContact.Item("StreetAddress").ToString) Then Address.Text = drContact.Item("StreetAddress").ToString
            If Not IsDBNull(drContact.Item("Phone").ToString) Then AttentionToPhone.Text = drContact.Item("Phone").ToString
            If Not IsDBNull(drContact.Item("EMail").ToString) Then AttentionToEmail.Text = drContact.Item("EMail").ToString
            If Not IsDBNull(drContact.Item("City").ToString) Then City.Text = drContact.Item("City").ToString
            If Not IsDBNull(drContact.Item("StateProv").ToString) Then
                ' The first State list entry is overwritten with the contact's value and selected,
                ' rather than the list being searched for a match.
                State.Items(0).Text = drContact.Item("StateProv").ToString
                State.Items(0).Value = drContact.Item("StateProv").ToString
                State.SelectedIndex = 0
            End If
            If Not IsDBNull(drContact.Item("PCode").ToString) Then Zip.Text = drContact.Item("PCode").ToString
        End If
        ds.Dispose()
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Protected Sub DeletePurchaseOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletePurchaseOrder.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ' Button text is the state flag: the localized caption is looked up by language prefix
        ' plus key, e.g. Language "EN" reads "EN Delete". Matching "Delete" moves to the confirm
        ' state; any other text resets it.
        If DeletePurchaseOrder.Text = Application("Item")(Session("Language") & " Delete") Then
            DeletePurchaseOrder.Text = Application("Item")(Session("Language") & " Are you sure?")
            DeletePurchaseOrder.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        Else
            DeletePurchaseOrder.Text = Application("Item")(Session("Language") & " Delete")
            DeletePurchaseOrder.Enabled = True
            Yes.Enabled = False
            No.Enabled = False
        End If
        Exit Sub
ErrorHandler:
        Call MsgBox(Err.Description)
        ' The audit message records the handler name, error number and description.
        Call WriteAudit("PurchaseOrder.aspx.vb:DeletePurchaseOrder_Click" & ":" & Trim(Str(Err.Number)) & " - " & Err.Description, Session("LoginID"), Session.SessionID)
        Exit Sub
    End Sub

    Protected Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ' An empty ID means no record is loaded, so there is nothing to delete.
        If DBID.Text = "" Then
            Exit Sub
        Else
            Dim lValidatedID As Long
            ' The ID must parse as a Long because it is later joined unquoted into filters; "12a"
            ' exits without deleting anything.
            If Not Long.TryParse(DBID.Text, lValidatedID) Then Exit Sub

            Dim gResult As Boolean

            'Check permissions for this type of update
            Dim oBiz As Object = CreateObject("EasyAccess.biz")
            ' Permission is checked for "Delete" on "Requisition"; a refusal restores the Delete
            ' caption and disables Yes and No before leaving.
            gResult = oBiz.CheckPermissions(Session("LoginID"), "Delete", "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing
            If gResult = False Then
                DeletePurchaseOrder.Text = Application("Item")(Session("Language") & " Delete")
                Yes.Enabled = False
                No.Enabled = False
                Exit Sub
            End If

            Dim sDBID As Object
            sDBID = DBID.Text

            'Delete detail line items associated with the purchase order
            oBiz = CreateObject("EasyAccess.biz")
            ' Dependent tables are cleared first and the PurchaseOrder row is deleted last, after
            ' every table keyed by this ID.
            gResult = oBiz.EADelete("LineItem", "PurchaseOrderID = " & sDBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            'Delete children in Association table
            Dim gMessageDeletefilter As String
            ' Links are removed in both directions; for ID 42 the filter matches rows where either
            ' EAModuleID or AssociatedEAModuleID is 42 for module PurchaseOrder.
            gMessageDeletefilter = "(EAModule = 'PurchaseOrder' and EAModuleID = " & sDBID & ") or (AssociatedEAModule = 'PurchaseOrder' and AssociatedEAModuleID = " & sDBID & ")"
            oBiz = CreateObject("BizClass.NET")
            gResult = oBiz.EADelete("Association", gMessageDeletefilter, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            Dim sAttachmentPath As String
            oBiz = CreateObject("BizClass.NET")
            gResult = oBiz.EADelete("Attachments", "EAModule = 'PurchaseOrder' And EAModuleID = " & sDBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            ' The attachment folder is the AttachmentUNC root plus "PurchaseOrder" and the ID,
            ' e.g. D:\Att gives D:\Att\PurchaseOrder42, with a separator added only when the root
            ' lacks one.
            sAttachmentPath = Session("AttachmentUNC")
            ' From here to the end of the procedure errors are skipped, so a missing folder, a
            ' failed delete or a failed audit save no longer reaches ErrorHandler.
            On Error Resume Next
            If Right(sAttachmentPath, 1) = "\" Then
                sAttachmentPath = sAttachmentPath & "PurchaseOrder" & sDBID
            Else
                sAttachmentPath = sAttachmentPath & "\PurchaseOrder" & sDBID
            End If

            'Delete all files in this directory.  Cannot delete folders if there are files in them.
            Kill(sAttachmentPath & "\*.*")

            'Delete folder using full pathname to the direcotry to be deleted.  Must be empty.
            RmDir(sAttachmentPath)

            'SLAMeasurement records need to be deleted explicitly as they were not added to the association table
            oBiz = CreateObject("BizClass.NET")
            ' These tables are cleared with raw statements because their rows are not reachable
            ' through the Association links removed above.
            gResult = oBiz.EASQL("Delete From SLAMeasurement Where EAModuleID = " & sDBID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            'EscalationAudit records need to be deleted explicitly as they were not added to the association table
            oBiz = CreateObject("BizClass.NET")
            gResult = oBiz.EASQL("Delete From EscalationAudit Where EAModuleID = " & sDBID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            'NotificationAudit records need to be deleted explicitly as they were not added to the association table
            oBiz = CreateObject("BizClass.NET")
            gResult = oBiz.EASQL("Delete From NotificationAudit Where EAModuleID = " & sDBID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            'Perform the delete for the parent record
            oBiz = CreateObject("EasyAccess.biz")
            gResult = oBiz.EADelete("PurchaseOrder", "PurchaseOrderID = " & sDBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oBiz = Nothing

            If Session("Auditing") = "Enabled" Then
                'Insert audit log record
                Dim sFieldsToAudit(255) As Object
                sFieldsToAudit(0) = "ID = " & sDBID
                sFieldsToAudit(1) = "AuditField = 'Delete PurchaseOrder'"                                  'Type of Access
                sFieldsToAudit(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"           'Who performed activity
                sFieldsToAudit(3) = "Action = 'Delete'"                                                    'Type of Access
                sFieldsToAudit(4) = "EAModule = 'PurchaseOrder'"                                            'Type of Access
                Dim dtNow As Date = Now
                ' Date parts are joined without zero padding, so single-digit months, days, hours,
                ' minutes and seconds appear as one digit.
                sFieldsToAudit(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"   'When activity took place

                oBiz = CreateObject("EasyAccess.biz")
                gResult = oBiz.EASave("Audit", "AuditID", sFieldsToAudit, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oBiz = Nothing
            End If

            ' The lock keeps the timestamp and submitter session ID updated together, recording
            ' when the purchase order data last changed and from which session cookie value.
            Application.Lock()
            Application("PurchaseOrderDBTimestamp") = Now()
            Application("PurchaseOrderSubmitterSessionID") = Request("ASP.NET_SessionID")
            Application.UnLock()
            ' The form is cleared and this session's record lock released before returning to the
            ' purchase order page.
            Call Clearfields()
            Session.Remove("RecordLockPurchaseOrderID")
            Response.Redirect("PurchaseOrder.aspx")
        End If
        Exit Sub
ErrorHandler:
        Call MsgBox(Err.Description)
        Call WriteAudit("PurchaseOrder.aspx.vb:Yes_Click" & ":" & Trim(Str(Err.Number)) & " - " & Err.Description, Session("LoginID"), Session.SessionID)
        Exit Sub
    End Sub

    Protected Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        ' Cancelling puts the buttons back in their initial state: Delete enabled with its normal
        ' caption, and Yes and No disabled.
        DeletePurchaseOrder.Text = Application("Item")(Session("Language") & " Delete")
        DeletePurchaseOrder.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        Call MsgBox(Err.Description)
        Call WriteAudit("PurchaseOrder.aspx.vb:No_Click" & ":" & Trim(Str(Err.Number)) & " - " & Err.Description, Session("LoginID"), Session.SessionID)
        Exit Sub
    End Sub

    Protected Sub RequisitionLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RequisitionLookup.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim lRecordID As Object
        If Trim(RequisitionID.Text) = "" Then
            ' The message is written into the page as a client-side VBScript MsgBox, using the
            ' localized text and the session's dialog title.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " There is no Requisition ID selected.*") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        lRecordID = RequisitionID.Text
        ' The requisition page receives the ID through this session key and tries to take a lock
        ' on that record.
        Session.Add("RecordLockRequisitionIDTryAndGetLock", lRecordID)
        Response.Redirect("Requisition.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

End Class
