Imports ADODB.Recordset
Imports ADODB.CursorLocationEnum
Imports ADODB.LockTypeEnum
Imports ADODB.DataTypeEnum
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Biz.BizClass

''' <summary>
''' Lists, uploads, opens, downloads and deletes the files attached to the purchase order whose ID
''' is held in Session("RecordLockPurchaseOrderID"). Each file is stored in a per-order folder
''' "PurchaseOrder&lt;ID&gt;" under Session("AttachmentUNC") and recorded through the business
''' object's saveAttachment call. Page_Load fills AttachmentList on the first request and relabels
''' the Line Items, Attachments and Associations link buttons with row counts. Deleting takes two
''' clicks: DeleteAttachment_Click1 enables DeleteYes and DeleteNo, and either of those restores the
''' DeleteAttachment button. Showing or saving a file writes an audit row when Session("Auditing")
''' is "Enabled", and the remaining handlers redirect to other pages.
''' </summary>
Public Class ServiceRequestPurchaseOrderAttachments
    Inherits System.Web.UI.Page
#Region "PreRender"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Declared for the Web Form designer; nothing in this class reads it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load and only calls the empty InitializeComponent, so it has no other
    ''' effect.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by The ASP.NET Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Runs on every request. The attachment list is filled only on the first request, but the
    ''' three count labels are queried and recomputed on every request, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' When Session("Tracing") is exactly "False", any runtime error jumps to the empty
            ' ERROR_HANDLER label and the rest of the load is skipped silently; otherwise errors
            ' propagate to ASP.NET.
            On Error GoTo ERROR_HANDLER
        End If
        ErrorMessage.Text = ""
        ' Translation runs only on the first request for a non-English language, and the
        ' translated texts are expected to persist across postbacks in view state.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        Dim oRS As New ADODB.RecordSet

        Dim sFileName As String
        Dim i As Integer
        Dim oClass As Object
        Dim ID As Object

        If Not Session("RecordLockPurchaseOrderID") Is Nothing Then
            AttachmentLabel.Text = Application(Session("Language") & " PurchaseOrder") & " " & Session("RecordLockPurchaseOrderID") & " " & Application(Session("Language") & " Attachments")
        End If
        DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
        DeleteNo.ToolTip = "Click here to not delete the current Attachment"
        AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
        DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
        ShowAttachment.ToolTip = "Click here to display or download the current Attachment"

        ' Sets the header in English on every request, so it replaces both the translated header
        ' built just above and the one set by Translate.
        AttachmentLabel.Text = "Purchase Order  " & Session("RecordLockPurchaseOrderID") & " Attachments"

        ' An ID of -1 is treated as an expired server license: a client-side VBScript MsgBox is
        ' injected through the ErrorMessage label and nothing else on the page is loaded or
        ' counted.
        ID = Session("RecordLockPurchaseOrderID")
        If ID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Your current server license has expired. Please contact ObleNo sales at 888-337-7720 or 905-729-3459, or visit our web site at http://www.ObleNo.com") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The list is built only on the first GET, and only when an order ID is in session; on
        ' postbacks the handlers below rebuild it themselves.
        If Not ID Is Nothing And Not Page.IsPostBack Then
            AttachmentList.Items.Clear()
            oClass = CreateObject("BeldaLia.biz")
            ' Returns an ADODB recordset whose FileName column holds each attachment's full stored
            ' path, not just its name.
            oRS = oClass.getAttachmentList(ID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no rows the recordset is closed and the list stays empty.
            If oRS.RecordCount = 0 Then
                oRS.Close()
                oClass = Nothing
            Else
                If Not oRS.EOF Then
                    oRS.MoveFirst()
                End If
                While Not oRS.EOF
                    sFileName = CStr(oRS.Fields("FileName").Value)
                    i = 1
                    ' Strips the directory part one backslash at a time. InStr finds the first "\"
                    ' and Mid keeps what follows it. When no backslash is left, InStr returns 0,
                    ' Mid(s, 1) returns the whole string, and the loop ends. For example,
                    ' "\\srv\att\PurchaseOrder12\quote.pdf" becomes "quote.pdf".
                    While Not i = 0
                        i = InStr(sFileName, "\")
                        sFileName = Mid(sFileName, i + 1)
                    End While
                    ' Items hold bare file names. Show, Save to Disk and Delete rebuild full paths
                    ' or URLs from these names plus the session's order ID.
                    AttachmentList.Items.Add(sFileName)
                    oRS.MoveNext()
                End While
                oRS.Close()
                oClass = Nothing
            End If
        End If
        'Update table headers to show the number of records.
        Dim oDS As New System.Data.DataSet
        oClass = CreateObject("BizClass.NET")
        ' Counts the LineItem rows whose PurchaseOrderID matches this order. The order ID from
        ' session is concatenated straight into the filter text.
        oDS = oClass.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' With zero rows the label keeps its existing text and style. With exactly one row it uses
        ' the singular phrase, for example "1 Line Item"; three rows give "3 Line Items", each
        ' phrase looked up in Application for the session language.
        If oDS.Tables(0).Rows.Count > 0 Then
            Schedule.ForeColor = Drawing.Color.DarkBlue
            Schedule.Font.Bold = True
            If oDS.Tables(0).Rows.Count = 1 Then
                Schedule.Text = oDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Line Item")
            Else
                Schedule.Text = oDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Line Items")
            End If
        End If
        oClass = CreateObject("BizClass.NET")
        ' Counts attachment rows in the Attachments table rather than items in AttachmentList, so
        ' the label reflects the stored records.
        oDS = oClass.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oDS.Tables(0).Rows.Count > 0 Then
            Whiteboard.ForeColor = Drawing.Color.DarkBlue
            Whiteboard.Font.Bold = True
            If oDS.Tables(0).Rows.Count = 1 Then
                Whiteboard.Text = oDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
            Else
                Whiteboard.Text = oDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
            End If
        End If
        oDS.Dispose()
        oClass = Nothing

        oClass = CreateObject("BizClass.NET")
        ' Same count-and-relabel pattern for Association rows linked to this order through
        ' EAModule and EAModuleID.
        oDS = oClass.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oDS.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Drawing.Color.DarkBlue
            Associations.Font.Bold = True
            If oDS.Tables(0).Rows.Count = 1 Then
                Associations.Text = oDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
            Else
                Associations.Text = oDS.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
            End If
        End If
        oDS.Dispose()
        oClass = Nothing

' Errors trapped under tracing land here and end the load with no message shown.
ERROR_HANDLER:

    End Sub
    ''' <summary>
    ''' Each control's text is looked up in Application under the key "&lt;language&gt; &lt;English
    ''' phrase&gt;". For example, with Session("Language") = "French" the search button reads
    ''' Application("French Search").
    ''' </summary>
    Private Sub Translate()

        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        SearchButton.Text = Application(Session("Language") & " Search")
        Change.Text = Application(Session("Language") & " Purchase Order")
        Schedule.Text = Application(Session("Language") & " Line Items")
        Associations.Text = Application(Session("Language") & " Associations")
        AttachmentLabel.Text = Application(Session("Language") & " Purchase Order Attachments")
        Whiteboard.Text = Application(Session("Language") & " Attachments")
        AddAttachment.Text = Application(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application(Session("Language") & " Yes")
        DeleteNo.Text = Application(Session("Language") & " No")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        Linkbutton4.Text = Application(Session("Language") & " Requisition Console")
        HelpLink.Text = Application(Session("Language") & " Help...")
        LinkButton2.Text = Application(Session("Language") & " My Purchase Orders")
        LinkButton1.Text = Application(Session("Language") & " My Pending POs")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        Logout.Text = Application(Session("Language") & " Logout")
ERROR_HANDLER:
    End Sub
    ''' <summary>
    ''' Saves the posted file under the order's folder, registers it through saveAttachment, then
    ''' reloads AttachmentList from the stored records.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click


        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        'Check to see if a valid session exists
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the request, so a timed-out session never reaches the upload steps.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim sPurchaseOrderID As Object

        Dim sFileName As String
        Dim sFilePath As String
        Dim i As Integer
        Dim oRS As ADODB.RecordSet

        Dim oClass As Object
        Dim oClass1 As Object
        Dim sAudit As String

        sPurchaseOrderID = Session("RecordLockPurchaseOrderID")
        ' An upload needs an order already in session, because the folder name and the saved
        ' record are both keyed by that ID.
        If sPurchaseOrderID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must be updating an PurchaseOrder to save an Attachment. Please save this PurchaseOrder first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' An empty posted file name means the user submitted without choosing a file.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        oRS = New ADODB.RecordSet
        sFilePath = FileInput.PostedFile.FileName
        i = 1
        'Get just the filename from the path
        While Not i = 0
            i = InStr(sFilePath, "\")
            sFilePath = Mid(sFilePath, i + 1)
        End While
        ' GetFileName also drops any part before a forward slash. Names left empty, or equal to
        ' "." or "..", are then rejected with the same prompt as a missing file.
        sFilePath = System.IO.Path.GetFileName(sFilePath)
        If sFilePath = "" Or sFilePath = "." Or sFilePath = ".." Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Files for which IsBlockedAttachment returns True are refused with a fixed English
        ' message, and nothing is written.
        If IsBlockedAttachment(sFilePath) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Dim sPath As String
        sPath = Server.MapPath(".")
        ' Builds the target path. For example, AttachmentUNC "\\srv\att", order 12 and "quote.pdf"
        ' give "\\srv\att\PurchaseOrder12\quote.pdf".
        sFilePath = Session("AttachmentUNC") & "\PurchaseOrder" & sPurchaseOrderID & "\" & sFilePath
        ' An existing file with the same name is never overwritten; the user must delete it first.
        ' Only when the name is free is the order's folder created, if absent, and the file saved.
        If System.IO.File.Exists(sFilePath) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " A file by this name is already attached to the PurchaseOrder. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\PurchaseOrder" & sPurchaseOrderID) Then
                sPath = Session("AttachmentUNC") & "\PurchaseOrder" & sPurchaseOrderID
                System.IO.Directory.CreateDirectory(sPath)
            End If
            FileInput.PostedFile.SaveAs(sFilePath)
        End If

        ' The array has six slots (indices 0–5); only indices 0 to 4 are filled, and index 5 stays
        ' Nothing.
        Dim aValues(5) As Object
        aValues(0) = "PurchaseOrder"
        aValues(1) = Session("RecordLockPurchaseOrderID")
        ' The stored path has single quotes doubled, the same form DeleteYes_Click uses when it
        ' matches the Filename column.
        aValues(2) = Replace(sFilePath, "'", "''")
        ' GetServerTime falls back to the local Now if the business object call fails under
        ' tracing.
        If Session("ServerTime") = "Enabled" Then
            aValues(3) = GetServerTime()
        Else
            aValues(3) = Now
        End If
        ' The file's size in bytes, as reported by the upload.
        aValues(4) = FileInput.PostedFile.ContentLength

        oClass = CreateObject("BeldaLia.biz")
        sAudit = oClass.saveAttachment(aValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oClass = Nothing

        ' Reloads the list from the stored records so it matches what saveAttachment just
        ' recorded. With no rows the handler ends with an empty list.
        AttachmentList.Items.Clear()
        oClass1 = CreateObject("BeldaLia.biz")
        oRS = oClass1.getAttachmentList(sPurchaseOrderID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oRS.RecordCount = 0 Then
            oRS.Close()
            oClass1 = Nothing
            Exit Sub
        End If
        oRS.MoveFirst()
        While Not oRS.EOF
            sFileName = CStr(oRS.Fields("FileName").Value)
            i = 1
            While Not i = 0
                i = InStr(sFileName, "\")
                sFileName = Mid(sFileName, i + 1)
            End While
            AttachmentList.Items.Add(sFileName)
            oRS.MoveNext()
        End While
        oRS.Close()
        oClass1 = Nothing

ERROR_HANDLER:

    End Sub


    ''' <summary>
    ''' Opens the selected attachment in a new browser window through its web URL, optionally
    ''' writing an audit row first.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click


        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        'Check to see if a valid session exists
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim sFile As String
        Dim oClass As Object
        Dim sAudit As Object

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Web URL form: "<AttachmentURL>/PurchaseOrder12/quote.pdf", with forward slashes in place
        ' of the UNC backslashes.
        sFile = Session("AttachmentURL") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "/" & AttachmentList.SelectedItem.Value

        If Session("Auditing") = "Enabled" Then
            ' Each element is a "column = value" fragment for EASave, and only the first eight of
            ' the 256 slots are used. Date parts are not zero-padded, so a time 7 minutes past the
            ' hour renders its minute as "7", not "07".
            Dim aValues(255) As Object
            aValues(0) = "ID = " & Session("RecordLockPurchaseOrderID")
            aValues(1) = "AuditField = 'Purchase Order Attachment'"
            aValues(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            aValues(3) = "Action = 'Show Attachment'"
            aValues(4) = "EAModule = 'PurchaseOrder'"
            Dim dtNow As Date = Now
            aValues(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            aValues(6) = "BeforeValue = '" & Replace(sFile, "'", "''") & "'"
            aValues(7) = "AfterValue = ''"
            oClass = CreateObject("BizClass.NET")
            sAudit = oClass.EASave("Audit", "AuditID", aValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oClass = Nothing
        End If

        ' Pop up a new window on the screen to render the HTML text.
        sFile = Replace(Replace(sFile, "\", "\\"), "'", "\'")
        ' Response.Write emits the script ahead of the page markup, and the browser runs it on
        ' load to open the file in a new window.
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & sFile & "')" & vbLf)
        Response.Write("</script>" & vbLf)

ERROR_HANDLER:
        ' Reached on success too, where Err.Number is 0 and nothing is shown. Any trapped error
        ' shows the "select an attachment" prompt.
        If Not Err.Number = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
        End If

    End Sub

    ''' <summary>
    ''' Cancels a pending delete by restoring the DeleteAttachment button and disabling both confirm
    ''' buttons.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click


        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        'Check to see if a valid session exists
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
ERROR_HANDLER:

    End Sub
    ''' <summary>
    ''' Second step of a delete. It removes the Attachments row, deletes the file, rebuilds the list
    ''' and resets the buttons. This handler sets no On Error, so errors here propagate.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        'Check to see if a valid session exists

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim sFilePath As String
        Dim sFilename As String
        Dim i As Integer
        Dim rsAttachmentList As New ADODB.RecordSet
        Dim ID As Object

        Dim oClass As Object
        Dim sAudit As String

        ID = Session("RecordLockPurchaseOrderID")
        ' Matches the row by the full stored path. For order 12 and item "quote.pdf" the filter
        ' ends with "Filename = '\\srv\att\PurchaseOrder12\quote.pdf'", with quotes in the name
        ' doubled as when the path was saved.
        sFilePath = "EAModule = 'PurchaseOrder' And EAModuleID = " & ID & " And Filename = '" & Session("AttachmentUNC") & "\PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"
        oClass = CreateObject("BeldaLia.biz")
        ' The database row is deleted before the file, so a failing file delete can leave a file
        ' with no record.
        sAudit = oClass.EADelete("Attachments", sFilePath, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oClass = Nothing

        ' GetFileName keeps only the final name part of the selected text before it is joined to
        ' the order folder.
        System.IO.File.Delete(Session("AttachmentUNC") & "\PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "\" & System.IO.Path.GetFileName(AttachmentList.SelectedItem.Text))

        AttachmentList.Items.Clear()
        oClass = CreateObject("BeldaLia.biz")
        rsAttachmentList = oClass.getAttachmentList(ID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Unlike Page_Load, this skips the RecordCount check and relies only on EOF, so an empty
        ' result simply leaves the list empty.
        If Not rsAttachmentList.EOF Then
            rsAttachmentList.MoveFirst()
        End If
        While Not rsAttachmentList.EOF
            sFilename = CStr(rsAttachmentList.Fields("FileName").Value)
            i = 1
            While Not i = 0
                i = InStr(sFilename, "\")
                sFilename = Mid(sFilename, i + 1)
            End While
            AttachmentList.Items.Add(sFilename)
            rsAttachmentList.MoveNext()
        End While
        rsAttachmentList.Close()
        oClass = Nothing
        ' Restores the same button state as DeleteNo_Click.
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False


        ' Shows the delete prompt only if Err holds a nonzero number when this point is reached.
        If Not Err.Number = 0 Then
            ' Probably trapping for a file that cannot be found.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub
    ''' <summary>
    ''' Abandons the session before redirecting, so the login page starts without the old session
    ''' values.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
ERROR_HANDLER:
    End Sub

    ''' <summary>
    ''' Returns the time reported by the business object. Under tracing, a failure returns the web
    ''' server's local Now instead; otherwise the error propagates to the caller.
    ''' </summary>
    Function GetServerTime() As Date

        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        Dim oClass As Object

        oClass = CreateObject("BeldaLia.biz")
        GetServerTime = oClass.GetServerTime
        oClass = Nothing
        Exit Function
ERROR_HANDLER:
        Return Now


    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' Redirects to whatever page name is stored in Session("ConsolePage").
        Response.Redirect(Session("ConsolePage"))
    End Sub


    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        ' The Associations link opens the purchase order approvals page.
        Response.Redirect("ServiceRequestPurchaseOrderApprovals.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")

    End Sub
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click

        Response.Redirect("ServiceRequestPurchaseOrder.aspx")

    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click

        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")

    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click

        Response.Redirect("RequisitionConsole.aspx")

    End Sub

    ''' <summary>
    ''' First step of a delete. It requires a selected item, changes the button to ask "Are you
    ''' sure?" and disables it, leaving only DeleteYes and DeleteNo active.
    ''' </summary>
    Protected Sub DeleteAttachment_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        'Check to see if a valid session exists
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAttachment.Text = Application(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
ERROR_HANDLER:

    End Sub
    Protected Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub
    ''' <summary>
    ''' Removing and then adding the key replaces any earlier value, so the search page sees "True"
    ''' in MyPendingPurchaseOrderRedirect after the redirect.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
ERROR_HANDLER:
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton1_Click, but it sets the MyPurchaseOrderRedirect key.
    ''' </summary>
    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If

        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")

ERROR_HANDLER:
    End Sub

    ''' <summary>
    ''' Streams the selected attachment from its UNC path as a download instead of opening it by
    ''' URL, optionally writing an audit row, then ends the response.
    ''' </summary>
    Protected Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ERROR_HANDLER
        End If
        'Check to see if a valid session exists
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim sFile As String
        Dim sFileSub As String
        Dim sPath2 As Object
        Dim oClass As Object
        Dim sAudit As Object

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        sFile = Session("AttachmentURL") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "/" & AttachmentList.SelectedItem.Text
        ' Physical path joined with forward slashes. GetFileName reduces the selected text to its
        ' name part before it is joined.
        sPath2 = Session("AttachmentUNC") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "/" & System.IO.Path.GetFileName(AttachmentList.SelectedItem.Text)
        ' Names whose last four characters are "HTML" in any case are sent as text/plain. For
        ' example, "page.html" matches, while "page.htm" yields ".HTM" and is sent as
        ' octet-stream.
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        sFileSub = IO.Path.GetFileName(sFile)
        ' Clearing headers and content discards the type and disposition set just above, so both
        ' are set again before flushing.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        ' Headers are flushed, the file bytes are written, and SuppressContent stops the page's
        ' own markup from being appended to the download.
        Response.Flush()
        Response.WriteFile(sPath2)
        Response.Flush() : Response.SuppressContent = True

        ' The audit row is written after the file has been sent, and it records the physical path
        ' rather than the URL.
        If Session("Auditing") = "Enabled" Then
            Dim aValues(255) As Object
            aValues(0) = "ID = " & Session("RecordLockPurchaseOrderID")
            aValues(1) = "AuditField = 'Purchase Order Attachment'"
            aValues(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            aValues(3) = "Action = 'Save Attachment to Disk'"
            aValues(4) = "EAModule = 'PurchaseOrder'"
            Dim dtNow As Date = Now
            aValues(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            aValues(6) = "BeforeValue = '" & Replace(sPath2, "'", "''") & "'"
            aValues(7) = "AfterValue = ''"
            oClass = CreateObject("BizClass.NET")
            sAudit = oClass.EASave("Audit", "AuditID", aValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            oClass = Nothing
        End If
        ' Ends the request so nothing further is written after the file.
        Response.End()
ERROR_HANDLER:

        ' Any trapped error, such as a missing file, shows the Save to Disk prompt.
        If Not Err.Number = 0 Then
            ' Probably trapping for a file that cannot be found.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
    End Sub
    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
    ''' <summary>
    ''' Opens the preview page; the order to preview is not passed in the URL.
    ''' </summary>
    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        Response.Redirect("ServiceRequestPurchaseOrderPreview.aspx")
    End Sub

End Class
