Option Strict Off
Imports ADODB
Imports System.Web.UI.Page
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing

''' <summary>
''' Serves the attachments tab of a purchase order whose ID is held in
''' Session("RecordLockPurchaseOrderID"). It lists that order's files and lets the user upload,
''' open, download and delete them. Files live on disk under Session("AttachmentUNC") in a folder
''' named PurchaseOrder plus the ID. Each attachment row stores the file's full path and is read and
''' written through late-bound COM business objects made with CreateObject. The list box shows only
''' leaf names, so each handler that touches a file rebuilds the full path from session values and
''' passes it to CheckAttachmentPath before use. Deletion takes two clicks: DeleteAttachment enables
''' DeleteYes and DeleteNo, which carry out or cancel it. Each On Error GoTo here is set only when
''' Session("Tracing") is "False", so with tracing on errors propagate instead of being trapped.
''' </summary>
Public Class PurchaseOrderAttachments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, including button postbacks. The tab counts below are recomputed each
    ''' time, but the attachment list is filled only on the first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AttachmentRS As New ADODB.Recordset
        Dim RecordLockPurchaseOrderID As Object
        Dim FileName As String
        Dim SlashLocation As Integer
        ' With tracing off, any error jumps to the empty ErrorHandler label and the rest of the
        ' page setup is skipped without a message.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ErrorMessage.Text = ""
        ' Contact logins are sent back to their console page; the redirect ends the request, so
        ' none of the setup below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' Captions are translated only on the first request of a non-English session, not on
        ' postbacks.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        Dim RecordLockObject
        Dim ds As DataSet

        'CARS-239 Enhancement Start:
        If Not Session("RecordLockPurchaseOrderID") Is Nothing Then
            AttachmentLabel.Text = Application("Item")(Session("Language") & " PurchaseOrder") & " " & Session("RecordLockPurchaseOrderID") & " " & Application("Item")(Session("Language") & " Attachments")
        End If
        'CARS-239 Enhancement End

        DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
        DeleteNo.ToolTip = "Click here to not delete the current Attachment"
        AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
        DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
        ShowAttachment.ToolTip = "Click here to display or download the current Attachment"

        AttachmentLabel.Text = "Purchase Order  " & Session("RecordLockPurchaseOrderID") & " Attachments"
        RecordLockPurchaseOrderID = Session("RecordLockPurchaseOrderID")
        ' An ID of -1 is treated as an expired server license. A client-side VBScript message box
        ' is emitted through ErrorMessage, and the page stops before loading anything.
        If RecordLockPurchaseOrderID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 888-337-7720 or 905-729-3459, or visit our web site at http://www.BeldaLiaHelpDesk.com") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The list is loaded only when an ID exists and this is not a postback; the handlers that
        ' change the list reload it themselves.
        If Not RecordLockPurchaseOrderID Is Nothing And Not Page.IsPostBack Then
            AttachmentList.Items.Clear()
            RecordLockObject = CreateObject("BeldaLia.biz")
            AttachmentRS = RecordLockObject.getAttachmentList(RecordLockPurchaseOrderID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' With no rows, the recordset is closed and the list stays empty.
            If AttachmentRS.RecordCount = 0 Then
                AttachmentRS.Close()
                RecordLockObject = Nothing
            Else
                If Not AttachmentRS.EOF Then AttachmentRS.MoveFirst()
                While Not AttachmentRS.EOF
                    FileName = AttachmentRS.Fields("FileName").Value
                    SlashLocation = 1
                    ' Strips everything up to each backslash until none is left. For
                    ' D:\att\PurchaseOrder12\quote.pdf, InStr gives 3, leaving
                    ' att\PurchaseOrder12\quote.pdf. It then gives 4, leaving
                    ' PurchaseOrder12\quote.pdf, and 16, leaving quote.pdf. Finally it gives 0,
                    ' Mid from 1 leaves the name unchanged, and the loop ends.
                    Do While SlashLocation <> 0
                        SlashLocation = InStr(FileName, "\")
                        FileName = Mid(FileName, SlashLocation + 1)
                    Loop
                    ' Adding a string gives the entry the same text and value, both the leaf name,
                    ' which later handlers read back.
                    AttachmentList.Items.Add(FileName)
                    AttachmentRS.MoveNext()
                End While
                ' Close recordsets and release them to free memory
                AttachmentRS.Close()
                RecordLockObject = Nothing
            End If
        End If

        '******* Added for Records Count on Tabs Start ***************
        ds = New DataSet
        ' Each of the four blocks below queries one related table through EAGet, filtered to this
        ' purchase order. When rows come back, the block turns that tab's link bold dark blue and
        ' shows the count.
        RecordLockObject = CreateObject("BizClass.NET")
        ds = RecordLockObject.EAGet("LineItem", "LineItemID", "EAModule = 'PurchaseOrder' and PurchaseOrderID = " & Session("RecordLockPurchaseOrderID"), 999, "PurchaseOrderID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Zero rows leaves the caption from Translate or the markup untouched. One row uses the
        ' singular key and any larger count the plural key, so 3 rows show "3 " followed by the
        ' translation for " Line Items".
        If ds.Tables(0).Rows.Count > 0 Then
            Schedule.ForeColor = Color.DarkBlue
            Schedule.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Schedule.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Line Item")
            Else
                Schedule.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Line Items")
            End If
        End If

        '******* Added for Records Count on Tabs End ***************

        '******* Added for Records Count on Tabs Start ***************
        RecordLockObject = CreateObject("BizClass.NET")
        ' Attachments match on EAModuleID rather than PurchaseOrderID. Their count goes on
        ' Whiteboard, the link that Translate captions as Attachments.
        ds = RecordLockObject.EAGet("Attachments", "EAModuleID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If ds.Tables(0).Rows.Count > 0 Then
            Whiteboard.ForeColor = Color.DarkBlue
            Whiteboard.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Whiteboard.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachment")
            Else
                Whiteboard.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachments")
            End If
        End If
        ds.Dispose()
        RecordLockObject = Nothing
        '******* Added for Records Count on Tabs End ***************

        '******* Added for Records Count on Tabs Start ***************
        RecordLockObject = CreateObject("BizClass.NET")
        ' Associations are counted by EAModuleID for this purchase order, like the attachments.
        ds = RecordLockObject.EAGet("Association", "AssociationID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If ds.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Color.DarkBlue
            Associations.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Associations.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Association")
            Else
                Associations.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Associations")
            End If
        End If
        ds.Dispose()
        RecordLockObject = Nothing
        '******* Added for Records Count on Tabs End ***************

        '******* Added for Records Count on Tabs Start ***************
        RecordLockObject = CreateObject("BizClass.NET")
        ' Approvals use the same pattern, and the count goes on the Approvals link.
        ds = RecordLockObject.EAGet("Approval", "ApprovalID", "EAModule = 'PurchaseOrder' and EAModuleID = " & Session("RecordLockPurchaseOrderID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If ds.Tables(0).Rows.Count > 0 Then
            Approvals.ForeColor = Color.DarkBlue
            Approvals.Font.Bold = True
            If ds.Tables(0).Rows.Count = 1 Then
                Approvals.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Approval")
            Else
                Approvals.Text = ds.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Approvals")
            End If
        End If
        ds.Dispose()
        RecordLockObject = Nothing
        '******* Added for Records Count on Tabs End ***************

        Exit Sub
' Trapped errors land here, and the method ends without telling the user.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Looks up each caption in Application("Item") under the language name, a space and the
    ''' English text, so Language "French" looks up "French Search". With tracing off, the first
    ''' failed lookup ends the method and the remaining captions keep their old text.
    ''' </summary>
    Private Sub Translate()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        Change.Text = Application("Item")(Session("Language") & " Purchase Order")
        Schedule.Text = Application("Item")(Session("Language") & " Line Items")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        AttachmentLabel.Text = Application("Item")(Session("Language") & " Purchase Order Attachments")
        Whiteboard.Text = Application("Item")(Session("Language") & " Attachments")
        AddAttachment.Text = Application("Item")(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application("Item")(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application("Item")(Session("Language") & " Yes")
        DeleteNo.Text = Application("Item")(Session("Language") & " No")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        Linkbutton4.Text = Application("Item")(Session("Language") & " Requisition Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help...")
        LinkButton2.Text = Application("Item")(Session("Language") & " My Purchase Orders")
        LinkButton1.Text = Application("Item")(Session("Language") & " My Pending POs")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        Logout.Text = Application("Item")(Session("Language") & " Logout")
        SaveToDisk.Text = Application("Item")(Session("Language") & " Save To Disk")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Checks the session, the current purchase order and the chosen file. It then saves the upload
    ''' into the purchase order's folder, records it through saveAttachment and reloads the list so
    ''' the new name shows.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        Dim PurchaseOrderID
        Dim AttachmentRS As ADODB.Recordset
        Dim UploadPath As String
        Dim FileName As String
        Dim RecordLockObject
        Dim Result As String
        Dim SlashLocation As Integer
        Dim Args() As Object
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' A missing LoggedIn entry means the session has expired; the redirect ends the request
        ' here.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        PurchaseOrderID = Session("RecordLockPurchaseOrderID")
        ' Without an ID there is no folder or row to attach to, so the user is told to save the
        ' purchase order first.
        If PurchaseOrderID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You must be updating an PurchaseOrder to save an Attachment. Please save this PurchaseOrder first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        AttachmentRS = New ADODB.Recordset
        ' The posted name can carry the client's full path, so it is cut back to the leaf name
        ' with the same backslash loop as Page_Load.
        FileName = FileInput.PostedFile.FileName
        SlashLocation = 1
        Do While SlashLocation <> 0
            SlashLocation = InStr(FileName, "\")
            FileName = Mid(FileName, SlashLocation + 1)
        Loop
        ' IsBlockedAttachment judges the leaf name alone. A true result stops the upload before
        ' anything touches disk.
        If IsBlockedAttachment(FileName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        UploadPath = Server.MapPath(".")
        FileName = Session("AttachmentUNC") & "\PurchaseOrder" & PurchaseOrderID & "\" & FileName
        ' Throws if the name, once resolved, points outside this purchase order's folder. With
        ' tracing off, that jumps to ErrorHandler and the upload ends silently.
        CheckAttachmentPath(Session("AttachmentUNC") & "\PurchaseOrder" & PurchaseOrderID, FileName)
        ' An existing file of the same name is never overwritten; the user must delete it first.
        If System.IO.File.Exists(FileName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " A file by this name is already attached to the PurchaseOrder. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The purchase order's folder is created on its first upload.
        If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\PurchaseOrder" & PurchaseOrderID) Then
            UploadPath = Session("AttachmentUNC") & "\PurchaseOrder" & PurchaseOrderID
            System.IO.Directory.CreateDirectory(UploadPath)
        End If
        FileInput.PostedFile.SaveAs(FileName)
        ' ReDim Args(5) gives six slots, indexes 0 to 5. Only 0 to 4 are filled, so slot 5 stays
        ' Nothing.
        ReDim Args(5)
        Args(0) = "PurchaseOrder"
        Args(1) = Session("RecordLockPurchaseOrderID")
        ' Stores the full server path rather than the leaf name, with single quotes doubled.
        ' DeleteYes_Click rebuilds the same path and doubling to find the row.
        Args(2) = Replace(FileName, "'", "''")
        ' The timestamp comes from the business object's clock when ServerTime is Enabled,
        ' otherwise from this web server's clock.
        If Session("ServerTime") = "Enabled" Then
            Args(3) = GetServerTime()
        Else
            Args(3) = Now()
        End If
        ' The upload's size in bytes.
        Args(4) = FileInput.PostedFile.ContentLength
        RecordLockObject = CreateObject("BeldaLia.biz")
        Result = RecordLockObject.saveAttachment(Args, Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordLockObject = Nothing
        AttachmentList.Items.Clear()
        RecordLockObject = CreateObject("BeldaLia.biz")
        AttachmentRS = RecordLockObject.getAttachmentList(PurchaseOrderID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' An empty result exits here, so MoveFirst is only reached when at least one row exists.
        If AttachmentRS.RecordCount = 0 Then
            AttachmentRS.Close()
            RecordLockObject = Nothing
            Exit Sub
        End If
        AttachmentRS.MoveFirst()
        While Not AttachmentRS.EOF
            FileName = AttachmentRS.Fields("FileName").Value
            SlashLocation = 1
            Do While SlashLocation <> 0
                SlashLocation = InStr(FileName, "\")
                FileName = Mid(FileName, SlashLocation + 1)
            Loop
            AttachmentList.Items.Add(FileName)
            AttachmentRS.MoveNext()
        End While
        ' Close recordsets and release them to free memory
        AttachmentRS.Close()
        RecordLockObject = Nothing
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window by writing a script that points at its
    ''' web URL. When auditing is on, it logs an audit row first.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim url As String
        Dim RecordLockObject
        Dim Result
        Dim Args() As Object
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' Nothing selected means there is nothing to open, so only a message is shown.
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Builds the address from AttachmentURL and the item's value, which is the leaf name. The
        ' file is therefore fetched over the web rather than from the UNC share.
        url = Session("AttachmentURL") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "/" & AttachmentList.SelectedItem.Value
        If Session("Auditing") = "Enabled" Then
            ' Args and args are one variable, since Visual Basic ignores case. ReDim gives 256
            ' slots, and only the first eight are filled with "Field = value" fragments for
            ' EASave.
            ReDim args(255)
            args(0) = "ID = " & Session("RecordLockPurchaseOrderID")
            args(1) = "AuditField = 'Purchase Order Attachment'"
            args(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            args(3) = "Action = 'Show Attachment'"
            args(4) = "EAModule = 'PurchaseOrder'"
            Dim dtNow As Date = Now
            ' The parts are not zero-padded, so 9:05:03 is written as 9:5:3.
            args(5) = "AuditDate = '" & Year(dtNow) _
                    & "-" & Month(dtNow) _
                    & "-" & Day(dtNow) _
                    & " " & Hour(dtNow) _
                    & ":" & Minute(dtNow) _
                    & ":" & Second(dtNow) & "'"
            args(6) = "BeforeValue = '" & Replace(url, "'", "''") & "'"
            args(7) = "AfterValue = '" & "" & "'"
            RecordLockObject = CreateObject("BizClass.NET")
            Result = RecordLockObject.EASave("Audit", "AuditID", args, Session("LoginType"), Session("LoginID"), Session.SessionID)
            RecordLockObject = Nothing
        End If
        ' Backslashes and single quotes are escaped so the URL stays inside the single-quoted
        ' JavaScript string below; it's.pdf becomes it\'s.pdf.
        url = Replace(Replace(url, "\", "\\"), "'", "\'")
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & url & "')" & vbLf)
        Response.Write("</script>" & vbLf)
' Successful runs also fall through to this label. Err.Number is 0 then, so the message appears
' only after a trapped error.
ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Else
        End If
    End Sub

    ''' <summary>
    ''' Cancels a pending delete by restoring the Delete caption and disabling the Yes/No pair, the
    ''' reverse of DeleteAttachment_Click1.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Second step of deletion: removes the attachment row, then the file, then reloads the list
    ''' and resets the confirmation buttons. This handler sets no On Error, so exceptions are not
    ''' trapped here.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        Dim DeleteSQL As String
        Dim EAModuleID As Object
        Dim AttachmentRS As New ADODB.Recordset
        Dim FileName As String
        Dim SlashLocation As Integer
        Dim RecordLockObject
        Dim Result As String
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        EAModuleID = Session("RecordLockPurchaseOrderID")
        ' The path check runs first, so a name that resolves outside the folder throws before the
        ' row or the file is touched.
        CheckAttachmentPath(Session("AttachmentUNC") & "\PurchaseOrder" & Session("RecordLockPurchaseOrderID"), Session("AttachmentUNC") & "\PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "\" & AttachmentList.SelectedItem.Text)
        ' Matches the row by module, purchase order ID and the full stored path. The path is built
        ' the way AddAttachment_Click stored it, including doubled single quotes.
        DeleteSQL = "EAModule = 'PurchaseOrder' And EAModuleID = " & EAModuleID & " And Filename = '" & Session("AttachmentUNC") & "\PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"
        RecordLockObject = CreateObject("BeldaLia.biz")
        Result = RecordLockObject.EADelete("Attachments", DeleteSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        RecordLockObject = Nothing
        ' The file on disk is removed only after EADelete has returned.
        System.IO.File.Delete(Session("AttachmentUNC") & "\PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "\" & AttachmentList.SelectedItem.Text)
        AttachmentList.Items.Clear()
        RecordLockObject = CreateObject("BeldaLia.biz")
        AttachmentRS = RecordLockObject.getAttachmentList(EAModuleID, "PurchaseOrder", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Guarding MoveFirst with EOF lets an empty result go straight to Close, leaving the list
        ' empty once the last file is deleted.
        If Not AttachmentRS.EOF Then AttachmentRS.MoveFirst()
        While Not AttachmentRS.EOF
            FileName = AttachmentRS.Fields("FileName").Value
            SlashLocation = 1
            Do While SlashLocation <> 0
                SlashLocation = InStr(FileName, "\")
                FileName = Mid(FileName, SlashLocation + 1)
            Loop
            AttachmentList.Items.Add(FileName)
            AttachmentRS.MoveNext()
        End While
        ' Close recordsets and release them to free memory
        AttachmentRS.Close()
        RecordLockObject = Nothing
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
' The normal path also reaches this label. Err.Number is 0 then, and no message is shown.
ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

    ''' <summary>
    ''' Session.Abandon discards every session value before the redirect to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the business object's clock. If tracing is off and the call fails, the local time
    ''' from Now is returned instead.
    ''' </summary>
    Function GetServerTime() As Date
        Dim bizObject
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        bizObject = CreateObject("BeldaLia.biz")
        GetServerTime = bizObject.GetServerTime
        bizObject = Nothing
        Exit Function
ErrorHandler:
        Return Now
    End Function

    ''' <summary>
    ''' This handler and the similar one-line handlers below only redirect to another page.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("PurchaseOrderAssociations.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        Response.Redirect("PurchaseOrder.aspx")
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        Response.Redirect("PurchaseOrderLineItems.aspx")
    End Sub

    Private Sub Linkbutton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Linkbutton4.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    ''' <summary>
    ''' First step of deletion: a selected item is required. The button's caption becomes a
    ''' confirmation prompt, the button disables itself, and DeleteYes and DeleteNo are enabled.
    ''' </summary>
    Protected Sub DeleteAttachment_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
        Exit Sub
ErrorHandler:
    End Sub

    Protected Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    ''' <summary>
    ''' Sets the MyPendingPurchaseOrderRedirect flag before going to the search page. Removing it
    ''' first leaves one fresh "True" value.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same pattern as LinkButton1_Click, but with the MyPurchaseOrderRedirect flag.
    ''' </summary>
    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Streams the selected file from the UNC folder to the browser as a download. It then writes
    ''' an audit row when auditing is on and ends the response.
    ''' </summary>
    Protected Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        Dim url As String
        Dim RecordLockObject
        Dim Result
        Dim Args() As Object
        Dim pfile
        Dim file As String
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        url = Session("AttachmentURL") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "/" & AttachmentList.SelectedItem.Text
        ' pfile joins its parts with forward slashes. Path.GetFullPath in CheckAttachmentPath
        ' normalises both paths, so the prefix test compares like with like.
        pfile = Session("AttachmentUNC") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID") & "/" & AttachmentList.SelectedItem.Text
        CheckAttachmentPath(Session("AttachmentUNC") & "/PurchaseOrder" & Session("RecordLockPurchaseOrderID"), pfile)

        ' Names ending in HTML in any case, such as report.html, go out as text/plain. Everything
        ' else goes out as application/octet-stream, including page.htm, whose last four
        ' characters are .HTM.
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=" + Chr(34) & AttachmentList.SelectedItem.Text + Chr(34))
        file = Path.GetFileName(url)
        ' These calls discard the headers and content buffered so far, including the two just set,
        ' so the type and disposition are set again below.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then  'MARS-Lite-663:Start
            Response.ContentType = "text/plain"
            'MARS-Lite-663:End
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=" + Chr(34) & AttachmentList.SelectedItem.Text + Chr(34))
        ' The first flush sends the headers before WriteFile copies the file bytes.
        ' SuppressContent then keeps the page's own markup out of the download.
        Response.Flush()
        Response.WriteFile(pfile)
        Response.Flush() : Response.SuppressContent = True

        ' The audit row is written after the file has gone out, with the UNC path as its before
        ' value.
        If Session("Auditing") = "Enabled" Then
            ReDim args(255)
            args(0) = "ID = " & Session("RecordLockPurchaseOrderID")
            args(1) = "AuditField = 'Purchase Order Attachment'"
            args(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            args(3) = "Action = 'Save Attachment to Disk'"
            args(4) = "EAModule = 'PurchaseOrder'"
            Dim dtNow As Date = Now
            args(5) = "AuditDate = '" & Year(dtNow) _
                    & "-" & Month(dtNow) _
                    & "-" & Day(dtNow) _
                    & " " & Hour(dtNow) _
                    & ":" & Minute(dtNow) _
                    & ":" & Second(dtNow) & "'"
            args(6) = "BeforeValue = '" & Replace(pfile, "'", "''") & "'"
            args(7) = "AfterValue = '" & "" & "'"
            RecordLockObject = CreateObject("BizClass.NET")
            Result = RecordLockObject.EASave("Audit", "AuditID", args, Session("LoginType"), Session("LoginID"), Session.SessionID)
            RecordLockObject = Nothing
        End If
        ' Response.End stops page processing so nothing else is appended to the downloaded file.
        Response.End()
ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

    ''' <summary>
    ''' Resolves both paths, trims trailing separators from the folder and appends exactly one, then
    ''' requires the file path to start with that prefix, ignoring case. Folder
    ''' D:\att\PurchaseOrder1 gives the prefix D:\att\PurchaseOrder1\. Both
    ''' D:\att\PurchaseOrder12\x.pdf and D:\att\PurchaseOrder1\..\PurchaseOrder7\x.pdf fail it and
    ''' throw UnauthorizedAccessException.
    ''' </summary>
    Private Sub CheckAttachmentPath(ByVal FolderPath As String, ByVal FilePath As String)
        Dim BaseFolder As String = Path.GetFullPath(FolderPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not Path.GetFullPath(FilePath).StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("The attachment path is outside the attachment folder.")
        End If
    End Sub

    Protected Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub PreviewPurchaseOrderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewPurchaseOrderButton.Click
        Response.Redirect("PurchaseOrderPreview.aspx")
    End Sub

    Protected Sub Approvals_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("PurchaseOrderApprovals.aspx")
    End Sub

End Class
