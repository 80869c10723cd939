Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math

Partial Public Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page


    Protected Sub AttentionTo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttentionTo.SelectedIndexChanged
        ' Both labels just end the sub: with Tracing exactly "False" errors jump to NoTrace,
        ' otherwise to Err_Renamed, which turns handling off and falls through to NoTrace. Either
        ' way a failing step stops the handler silently, and the controls keep whatever was set
        ' before it. The same scheme is used by every handler below.
        On Error GoTo Err_Renamed
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        '****************
        '*** SECURITY ***
        If Session("LoggedIn") Is Nothing Then
            ' Response.Redirect ends the current response, so nothing below runs for a session
            ' without a login.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '*** SECURITY ***
        '****************
        Dim l_AttentionTo As String
        Dim rRow As DataRow
        Dim rs As DataSet
        ' Quotes are doubled so the id can sit inside the quoted filter, for example O'Neil
        ' becomes O''Neil.
        l_AttentionTo = Replace(AttentionTo.SelectedItem.Value, "'", "''")
        Dim oAccess
        oAccess = CreateObject("BizClass.NET")

        ' At most one row is asked for, so only the first contact in ContactID descending order is
        ' used.
        rs = oAccess.EAGet("Contact", "*", "ContactID = '" & l_AttentionTo & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no matching contact, the shipping fields keep their current values.
        If rs.Tables(0).Rows.Count < 1 Then
            rs.Dispose()
            oAccess = Nothing
            Exit Sub
        End If

        rRow = rs.Tables(0).Rows(0)

        '*** Address Text ***
        If Not IsDBNull(rRow("StreetAddress").ToString()) Then
            ' ToString turns a DBNull column into "", so a null column clears the field rather
            ' than leaving it alone.
            Address.Text = rRow("StreetAddress").ToString()
        End If

        '*** AttentionTo Phone Text ***
        If Not IsDBNull(rRow("Phone").ToString()) Then
            AttentionToPhone.Text = rRow("Phone").ToString()
        End If

        '*** AttentionTo Email Text ***
        If Not IsDBNull(rRow("EMail").ToString()) Then
            AttentionToEmail.Text = rRow("EMail").ToString()
        End If

        '*** City Text ***
        If Not IsDBNull(rRow("City").ToString()) Then
            City.Text = rRow("City").ToString()
        End If

        '*** State Text ***
        If Not IsDBNull(rRow("StateProv").ToString()) Then
            ' The blank item 0 of State is the slot for a stored value, as in Page_Load. Text and
            ' Value both take the contact's state, and selecting index 0 makes it the shown item.
            State.Items(0).Text = rRow("StateProv").ToString()
            State.Items(0).Value = rRow("StateProv").ToString()
            State.SelectedIndex = 0
        End If

        '*** Zip Text ***
        If Not IsDBNull(rRow("PCode").ToString()) Then
            Zip.Text = rRow("PCode").ToString()
        End If
        rs.Dispose()

        oAccess = Nothing

        Exit Sub
Err_Renamed:
        On Error GoTo 0
NoTrace:
    End Sub
    ''' <summary>
    ''' Deletion takes two clicks. This button only arms or disarms the Yes and No buttons, and
    ''' Yes_Click does the deleting.
    ''' </summary>
    Protected Sub DeletePurchaseOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePurchaseOrder.Click
        On Error GoTo Err_Renamed
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        '****************
        '*** SECURITY ***
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '*** SECURITY ***
        '****************
        If DeletePurchaseOrder.Text = Application.Item(Session("Language") & " Delete") Then
            DeletePurchaseOrder.Text = Application.Item(Session("Language") & " Are you sure?")
            DeletePurchaseOrder.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        Else
            DeletePurchaseOrder.Text = Application.Item(Session("Language") & " Delete")
            DeletePurchaseOrder.Enabled = True
            Yes.Enabled = False
            No.Enabled = False
        End If

        Exit Sub
Err_Renamed:
        On Error GoTo 0
NoTrace:
    End Sub
    Protected Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        On Error GoTo Err_Renamed
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        '****************
        '*** SECURITY ***
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '*** SECURITY ***
        '****************
        Dim fs As String
        Dim bResult As Boolean
        ' An empty DBID means no order is loaded, so there is nothing to delete.
        If DBID.Text = "" Then
            Exit Sub
        End If

        '****************
        '*** SECURITY ***

        Dim oAccess
        oAccess = CreateObject("EasyAccess.biz")
        ' The permission checked is Delete on Requisition.
        bResult = oAccess.CheckPermissions(Session("LoginID"), "Delete", "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing

        If Not (bResult) Then
            ' On a denied check, only the button text is reset and Yes and No are turned off, and
            ' nothing is deleted.
            DeletePurchaseOrder.Text = Application.Item(Session("Language") & " Delete")
            Yes.Enabled = False
            No.Enabled = False
            Exit Sub
        End If
        '*** SECURITY ***
        '****************

        '********************************* Record-Level Security Start ********************************
        Dim lPurchaseOrderID As Object
        lPurchaseOrderID = DBID.Text

        Dim lParsedPurchaseOrderID As Long
        ' Only an id that parses as a Long goes on. The filters below still concatenate the text
        ' in lPurchaseOrderID, not the parsed value.
        If Not Long.TryParse(DBID.Text, lParsedPurchaseOrderID) Then
            Exit Sub
        End If

        'There's no use in checking, it can only be locked if the current user has it locked.  All the same user.
        '********************************* Record-Level Security End ********************************

        oAccess = CreateObject("EasyAccess.biz")
        ' Dependent rows go first: line items, associations, attachments and their folder, then
        ' the SLA, escalation and notification audit rows. The PurchaseOrder row itself is removed
        ' last, after every row that refers to its id.
        bResult = oAccess.EADelete("LineItem", "PurchaseOrderID = " & lPurchaseOrderID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing

        ' For id 42 this matches associations where the order is either side: (EAModule =
        ' 'PurchaseOrder' and EAModuleID = 42) or (AssociatedEAModule = 'PurchaseOrder' and
        ' AssociatedEAModuleID = 42).
        Dim l_EAWhere As String = "(EAModule = 'PurchaseOrder' and EAModuleID = " & lPurchaseOrderID & ") or (AssociatedEAModule = 'PurchaseOrder' and AssociatedEAModuleID = " & lPurchaseOrderID & ")"

        oAccess = CreateObject("BizClass.NET")
        bResult = oAccess.EADelete("Association", l_EAWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing

        oAccess = CreateObject("EasyAccess.biz")
        bResult = oAccess.EADelete("Attachments", "EAModule = 'PurchaseOrder' And EAModuleID = " & lPurchaseOrderID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing
        fs = Session("AttachmentUNC")
        ' From here to the end of the sub, any failing step, including the file deletes and the
        ' later database calls, is skipped rather than ending the sub.
        On Error Resume Next
        ' The folder is the attachment share plus "PurchaseOrder" and the id. D:\Attach\ with id
        ' 42 gives D:\Attach\PurchaseOrder42, and D:\Attach gets the missing backslash added.
        If Right(fs, 1) = "\" Then
            fs = fs & "PurchaseOrder" & lPurchaseOrderID
        Else
            fs = fs & "\PurchaseOrder" & lPurchaseOrderID
        End If

        ' The files must be removed first because RmDir only removes an empty folder.
        Kill(fs & "\*.*")
        RmDir(fs)

        oAccess = CreateObject("BizClass.NET")
        bResult = oAccess.EASQL("Delete From SLAMeasurement Where EAModuleID = " & lPurchaseOrderID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing

        oAccess = CreateObject("BizClass.NET")
        bResult = oAccess.EASQL("Delete From EscalationAudit Where EAModuleID = " & lPurchaseOrderID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing

        oAccess = CreateObject("BizClass.NET")
        bResult = oAccess.EASQL("Delete From NotificationAudit Where EAModuleID = " & lPurchaseOrderID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing

        oAccess = CreateObject("EasyAccess.biz")
        bResult = oAccess.EADelete("PurchaseOrder", "PurchaseOrderID = " & lPurchaseOrderID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oAccess = Nothing


        ' An audit row is written only when Auditing is exactly "Enabled". fa holds "Field =
        ' value" strings in 256 slots, of which the first six are used.
        If Session("Auditing") = "Enabled" Then
            Dim fa(255)
            fa(0) = "ID = " & lPurchaseOrderID
            fa(1) = "AuditField = 'Delete PurchaseOrder'"
            fa(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            fa(3) = "Action = 'Delete'"
            fa(4) = "EAModule = 'PurchaseOrder'"
            Dim dtNow As Date = Now()
            ' The date parts are not zero-padded, so a time of 9:07:04 is written as 9:7:4.
            fa(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            oAccess = CreateObject("EasyAccess.biz")
            bResult = oAccess.EASave("Audit", "AuditID", fa, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oAccess = Nothing

        End If
        ' The lock makes the timestamp and the submitter's session id change together for other
        ' requests that read them.
        Application.Lock()
        Application.Item("PurchaseOrderDBTimestamp") = Now()
        Application.Item("PurchaseOrderSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()
        Call Clearfields()
        ' With the key removed, Page_Load on the redirected page has no order id and skips locking
        ' and loading, so an empty form is shown.
        Session.Remove("RecordLockPurchaseOrderID")
        Response.Redirect("ServiceRequestPurchaseOrder.aspx")

        Exit Sub
Err_Renamed:
        On Error GoTo 0
NoTrace:
    End Sub

    ''' <summary>
    ''' Cancelling restores the initial state: the Delete text is back, the button is enabled again,
    ''' and Yes and No are off.
    ''' </summary>
    Protected Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        On Error GoTo Err_Renamed
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        '****************
        '*** SECURITY ***
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '*** SECURITY ***
        '****************
        DeletePurchaseOrder.Text = Application.Item(Session("Language") & " Delete")
        DeletePurchaseOrder.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
Err_Renamed:
        On Error GoTo 0
NoTrace:
    End Sub


    Protected Sub RequisitionLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequisitionLookup.Click
        On Error GoTo Err_Renamed
        If Session("Tracing") = "False" Then
            On Error GoTo NoTrace
        End If
        ' A blank or all-space id only shows a client-side VBScript MsgBox through the
        ' ErrorMessage label.
        If Trim(RequisitionID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " There is no Requisition ID selected.*") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '********************************* Record-Level Security Start ********************************
        Dim sRequisitionID
        sRequisitionID = RequisitionID.Text
        ' The id is handed to Requisition.aspx through this session key before the redirect.
        Session.Add("RecordLockRequisitionIDTryAndGetLock", sRequisitionID)
        Response.Redirect("Requisition.aspx")
        '********************************* Record-Level Security End ********************************

        Exit Sub
Err_Renamed:
        On Error GoTo 0
NoTrace:
    End Sub
End Class
