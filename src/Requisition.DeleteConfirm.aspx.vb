' Deletes one requisition after the user confirms, along with everything tied to it: its
' approvals, work log, SLA, escalation and notification records, associations, attachment rows and
' attachment folder. It then finds each purchase order raised from the requisition and removes
' that order with the same kinds of dependents plus its line items. Each step creates a fresh
' business object, runs one delete or query, and releases it. When auditing is on, each deleted
' order and the requisition get an audit row. Finally the page publishes a new timestamp in
' Application state, clears its session lock and redirects to the requisition page.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ADODB


Partial Public Class Requisition
    Inherits System.Web.UI.Page

    Private Sub YesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesButton.Click
        ' When Tracing is anything other than "False", no handler is installed, so errors
        ' propagate instead of jumping to ErrorHandler.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            ' The redirect ends the response, so nothing below runs for a session that has no
            ' login.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim RequisitionIDDeleted As Object
        Dim hasDeletePermission, deleteResult As Boolean
        Dim Where As String
        Dim FileName As String
        Dim bizObject As Object
        Dim PurchaseOrderRst As New ADODB.Recordset
        Dim PurchaseOrderID As Integer
        Dim Service As Object

        '^^^^^ Declarations Region ^^^^^

        If IncidentID.Text = "" Then
            Exit Sub
        End If

        Dim RequisitionIDNumber As Long
        ' Every where clause below concatenates the ID text, so only text that parses as a Long
        ' gets that far. For example, "42" continues and "42a" exits.
        If Not Long.TryParse(IncidentID.Text, RequisitionIDNumber) Then
            Exit Sub
        End If

        bizObject = CreateObject("EasyAccess.biz")
        ' The login ID is passed twice: once with single quotes doubled, for use inside SQL, and
        ' once as it is.
        hasDeletePermission = bizObject.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        If hasDeletePermission = False Then
            ' The message comes from Application state under a language-prefixed key. For example,
            ' Language "English" reads "English Delete". Both buttons are then disabled so the
            ' user cannot retry.
            DeleteRequisition.Text = Application(Session("Language") & " Delete")
            YesButton.Enabled = False
            NoButton.Enabled = False
            Return
        End If

        ' This holds the original text rather than the parsed number, and that text is what gets
        ' spliced into every clause.
        RequisitionIDDeleted = IncidentID.Text

        'Delete the requisition, the records corresponding to it in the association table.

        bizObject = CreateObject("BizClass.NET")
        ' Each call overwrites deleteResult and nothing checks it, so a failed step does not stop
        ' the ones after it.
        deleteResult = bizObject.EADelete("Requisition", "RequisitionID = " & RequisitionIDDeleted, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("BizClass.NET")
        deleteResult = bizObject.EADelete("Approval", "EAModule = 'Requisition' and EAModuleID = " & RequisitionIDDeleted, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("BizClass.NET")
        ' Dependent tables are cleared with raw SQL through EASQL, while the main tables go
        ' through EADelete with a table name and a where clause.
        deleteResult = bizObject.EASQL("Delete From RequisitionWorkLog Where RequisitionID = " & RequisitionIDDeleted, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("BizClass.NET")
        deleteResult = bizObject.EASQL("Delete From SLAMeasurement Where EAModuleID = " & RequisitionIDDeleted & " And EAModule = 'Requisition'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("BizClass.NET")
        deleteResult = bizObject.EASQL("Delete From EscalationAudit Where EAModuleID = " & RequisitionIDDeleted & " And EAModule = 'Requisition'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        bizObject = CreateObject("BizClass.NET")
        deleteResult = bizObject.EASQL("Delete From NotificationAudit Where EAModuleID = " & RequisitionIDDeleted & " And EAModule = 'Requisition'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Delete associated records in the Associate table for Requisition

        Where = "(EAModule = 'Requisition' and EAModuleID = " & RequisitionIDDeleted & ") or (AssociatedEAModule = 'Requisition' and AssociatedEAModuleID = " & RequisitionIDDeleted & ")"

        ' The where clause matches the requisition on either side of an association, so links
        ' pointing to it and links from it are both removed.
        bizObject = CreateObject("BizClass.NET")
        deleteResult = bizObject.EADelete("Association", Where, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Delete any attachement entries for Requisition 

        bizObject = CreateObject("EasyAccess.biz")
        deleteResult = bizObject.EADelete("Attachments", "EAModule = 'Requisition' And EAModuleID = " & RequisitionIDDeleted, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'Delete the attachments in the UNC folder

        FileName = Session("AttachmentUNC")
        ' This Resume Next stays in force for the rest of the handler. From here on, any failure,
        ' including the folder and purchase-order steps, silently moves to the next statement.
        On Error Resume Next
        ' This adds a separator only when needed. For example, a share of "Files\" and one of
        ' "Files" both yield "Files\Requisition42".
        If Microsoft.VisualBasic.Right(FileName, 1) = "\" Then
            FileName = FileName & "Requisition" & RequisitionIDDeleted
        Else
            FileName = FileName & "\Requisition" & RequisitionIDDeleted
        End If
        Kill(FileName & "\*.*")
        ' RmDir only removes an empty folder, which is why Kill clears its files first. A folder
        ' that is missing or still has subfolders raises an error that Resume Next passes over.
        RmDir(FileName)


        'Look for purchase orders associated with the deleted Requisition.

        Service = CreateObject("EasyAccess.biz")

        ' This fetches up to 99999 PurchaseOrderID values, in ascending order, for orders whose
        ' EAModule is Requisition and which point at this requisition.
        PurchaseOrderRst = Service.EAGet("PurchaseOrder", "PurchaseOrderID", "EAModule='Requisition' and RequisitionID = " & RequisitionIDDeleted, 99999, "PurchaseOrderID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' On an empty recordset MoveFirst raises an error, which Resume Next skips, and the EOF
        ' test then ends the loop at once.
        PurchaseOrderRst.MoveFirst()

        Do While Not PurchaseOrderRst.EOF

            'Obtain the purchase order's ID


            If Not IsDBNull(PurchaseOrderRst.Fields("PurchaseOrderID").Value) Then

                ' An ID that is not numeric jumps to SkipPurchaseOrder. That order and all its
                ' dependents are left in place.
                If IsNumeric(PurchaseOrderRst.Fields("PurchaseOrderID").Value) = True Then
                    PurchaseOrderID = PurchaseOrderRst.Fields("PurchaseOrderID").Value
                Else
                    GoTo SkipPurchaseOrder
                End If

                'Delete any line items related to purchase order being deleted

                bizObject = CreateObject("EasyAccess.biz")
                deleteResult = bizObject.EADelete("LineItem", "PurchaseOrderID = " & PurchaseOrderID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                'Delete associated records in the Associate table

                Where = "(EAModule = 'PurchaseOrder' and EAModuleID = " & PurchaseOrderID & ") or (AssociatedEAModule = 'PurchaseOrder' and AssociatedEAModuleID = " & PurchaseOrderID & ")"

                bizObject = CreateObject("BizClass.NET")
                deleteResult = bizObject.EADelete("Association", Where, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                'Delete any attachment entries

                bizObject = CreateObject("EasyAccess.biz")
                deleteResult = bizObject.EADelete("Attachments", "EAModule = 'PurchaseOrder' And EAModuleID = " & PurchaseOrderID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                'Delete any attachment that are on the server

                FileName = Session("AttachmentUNC")
                On Error Resume Next
                If Microsoft.VisualBasic.Right(FileName, 1) = "\" Then
                    FileName = FileName & "PurchaseOrder" & PurchaseOrderID
                Else
                    FileName = FileName & "\PurchaseOrder" & PurchaseOrderID
                End If
                ' This uses the same folder naming as the requisition, for example
                ' "Files\PurchaseOrder7", with the same Kill-then-RmDir order.
                Kill(FileName & "\*.*")
                RmDir(FileName)

                'Delete any SLA records associated with this purchase order.

                bizObject = CreateObject("BizClass.NET")
                deleteResult = bizObject.EASQL("Delete From SLAMeasurement Where EAModuleID = " & PurchaseOrderID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                bizObject = CreateObject("BizClass.NET")
                deleteResult = bizObject.EASQL("Delete From EscalationAudit Where EAModuleID = " & PurchaseOrderID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                bizObject = CreateObject("BizClass.NET")
                deleteResult = bizObject.EASQL("Delete From NotificationAudit Where EAModuleID = " & PurchaseOrderID & " And EAModule = 'PurchaseOrder'", Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                'Delete the purchase order with the deleted requisition

                bizObject = CreateObject("EasyAccess.biz")
                ' The order row itself is removed only after its line items, associations,
                ' attachments and audit-type records.
                deleteResult = bizObject.EADelete("PurchaseOrder", "PurchaseOrderID = " & PurchaseOrderID, Session("LoginType"), Session("LoginID"), Session.SessionID)
                bizObject = Nothing

                If Session("Auditing") = "Enabled" Then

                    'Audit the deletion

                    Dim AuditValues(255) 'enough for 127 field/value pairs

                    ' The audit row is built as "field = value" fragments. Only the first six of
                    ' the 256 slots are filled.
                    AuditValues(0) = "ID = " & PurchaseOrderID
                    AuditValues(1) = "AuditField = 'Delete PurchaseOrder because Requisition deleted'"
                    AuditValues(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    AuditValues(3) = "Action = 'Delete'"
                    AuditValues(4) = "EAModule = 'PurchaseOrder'"
                    Dim dtNow As Date = Now
                    ' The date parts are not zero-padded. For example, minute 5 and second 9
                    ' become ":5:9" rather than ":05:09".
                    AuditValues(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

                    bizObject = CreateObject("EasyAccess.biz")
                    ' deleteResult receives the save result here too and, as before, nothing
                    ' checks it.
                    deleteResult = bizObject.EASave("Audit", "AuditID", AuditValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    bizObject = Nothing

                End If

' This label sits inside the DBNull check, so skipped orders still reach MoveNext below.
SkipPurchaseOrder:
                'Go to the next purchase order
            End If

            PurchaseOrderRst.MoveNext()
        Loop

        Service = Nothing

        ' The requisition's own audit row is written only after all its purchase orders have been
        ' processed.
        If Session("Auditing") = "Enabled" Then

            'Audit the deletion

            Dim AuditValues(255) 'enough for 127 field/value pairs

            AuditValues(0) = "ID = " & RequisitionIDDeleted
            AuditValues(1) = "AuditField = 'Delete Requisition'"
            AuditValues(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditValues(3) = "Action = 'Delete'"
            AuditValues(4) = "EAModule = 'Requisition'"
            Dim dtNow As Date = Now
            AuditValues(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Microsoft.VisualBasic.Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"

            bizObject = CreateObject("EasyAccess.biz")
            deleteResult = bizObject.EASave("Audit", "AuditID", AuditValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            bizObject = Nothing

        End If

        'Set the new timestamp 
        Application.Lock()
        ' Both Application values are assigned between Lock and UnLock, so no other request
        ' changes Application state between the two assignments.
        Application("RequisitionDBTimestamp") = Now

        ' Request(...) searches the request collections, including cookies, for the session cookie
        ' value.
        Application("RequisitionSubmitterSessionID") = Request("ASP.NET_SessionID")
        Application.UnLock()

        ClearRequisition()

        ' This drops the session's record-lock entry for the deleted requisition before leaving
        ' the page.
        Session.Remove("RecordLockRequisitionID")

        Response.Redirect("Requisition.aspx")

' When tracing is off, an error before the first Resume Next lands here, and the handler ends
' without redirecting or showing a message.
ErrorHandler:

    End Sub


End Class
