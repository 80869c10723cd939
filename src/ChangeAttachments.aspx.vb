''' <summary>
''' Code-behind for a page that lists, uploads, opens, downloads and deletes the file attachments of
''' the change whose ID is held in Session("RecordLockChangeID"). Page_Load fills the list box from
''' getAttachmentList on first load, and on every request it turns each related-record navigation
''' button into a bold count such as "3 Tasks" using EAGet queries; most other buttons just redirect
''' to sibling pages. Each attachment exists both as a file under
''' Session("AttachmentUNC")\Change&lt;ID&gt;\ and as a database row, so adding and deleting touch
''' both, and AttachmentFilePath resolves names inside that folder. Deleting takes two clicks:
''' DeleteAttachment_Click shows the Yes/No buttons and DeleteYes_Click removes the attachment. Most
''' handlers trap errors only when Session("Tracing") is "False", jumping to an Err_Handler label at
''' their end.
''' </summary>
Public Class ChangeAttachments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds bare file names with the folder part stripped off; Items.Add with a string sets both
    ''' Text and Value to that name, and the show, save and delete handlers rebuild full paths from
    ''' it.
    ''' </summary>
    Protected WithEvents AttachmentList As System.Web.UI.WebControls.ListBox
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' DeleteYes and DeleteNo are made visible by DeleteAttachment_Click and hidden again by
    ''' DeleteNo_Click and DeleteYes_Click; view state keeps that visibility across the postback
    ''' between the two clicks.
    ''' </summary>
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The uploaded file that AddAttachment_Click checks, names and saves.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    Protected WithEvents Change As System.Web.UI.WebControls.Button
    Protected WithEvents Task As System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewTask As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewChange As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives small VBScript blocks that pop up a MsgBox in the browser; it is emptied at the
    ''' start of every load, so a message appears only once.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents ChangeConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It sets the header label and culture, translates and adds tooltips on
    ''' first load only, recomputes the related-record counts each time, and fills the attachment
    ''' list only when the request is not a postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ChangeID
        ' Error trapping is turned on only when tracing is "False"; with tracing on, any exception
        ' goes past this page unhandled.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Contact-type logins cannot use this page and are sent to their console page;
        ' Response.Redirect stops the rest of this request.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(CType(Session("ConsolePage"), String))
        End If
        ErrorMessage.Text = ""
        If Not IsNothing(Session("RecordLockChangeID")) Then
            ' Labels are looked up in application state under the session language plus a space
            ' plus the English phrase; for example, language "French" reads the key "French
            ' Attachments for Change".
            AttachmentLabel.Text = Application(Session("Language") & " Attachments for Change") & " " & Session("RecordLockChangeID")
        Else
            AttachmentLabel.Text = Application(Session("Language") & " Change Attachments")
        End If
        ' Applies the user's saved locale to the session, which changes how dates and numbers are
        ' formatted. A missing or zero LCID keeps the current one.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then Session.LCID = CType(Session("LCID"), Integer)
        Dim oRs As ADODB.Recordset
        Dim ds As DataSet
        Dim sReturn As String
        Dim sComp As String
        Dim x As Integer
        oRs = New ADODB.Recordset  'define recordset object
        ' Tooltips and translated captions are set only on the first load; on postbacks view state
        ' keeps them.
        If Not Page.IsPostBack Then
            LoadToolTip()
        End If
        If Session("Language") <> "English" And Not (Page.IsPostBack) Then
            ' Translate runs before the count loop below, so on first load the count captions
            ' replace the plain translated ones. Swapping the order would overwrite the counts.
            Translate()
        End If
        ' Each block below asks EAGet for up to 999 rows linked to this change. When at least one
        ' row comes back, it makes the matching button bold and dark blue and writes the count
        ' with a singular or plural caption; for example, 1 row gives "1 Worklog" and 4 rows give
        ' "4 Worklogs". A count of zero leaves the button's existing caption alone.
        If Not IsNothing(Session("RecordLockChangeID")) Then
            ChangeID = Session("RecordLockChangeID")
            ds = New DataSet()
            Dim oBiz
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), _
            999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Worklogs.ForeColor = System.Drawing.Color.DarkBlue
                Worklogs.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklog")
                Else
                    Worklogs.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Worklogs")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            ' A new component is created for every query. The same filter pattern, EAModule =
            ' 'Change' and EAModuleID = <ID>, is reused in most of the blocks that follow.
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & _
            Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                ImpactedAreas.ForeColor = System.Drawing.Color.DarkBlue
                ImpactedAreas.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Area")
                Else
                    ImpactedAreas.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Impacted Areas")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & _
            Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Task.ForeColor = System.Drawing.Color.DarkBlue
                Task.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Task.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Task")
                Else
                    Task.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Tasks")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & _
            Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Approvals.ForeColor = System.Drawing.Color.DarkBlue
                Approvals.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approval")
                Else
                    Approvals.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Approvals")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & _
            Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = System.Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finance")
                Else
                    Finances.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finances")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            oBiz = CreateObject("BizClass.NET")
            ' Associations are counted in both directions: rows where this change is the source
            ' and rows where it is the associated record.
            ds = oBiz.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & _
            Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & _
            Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = System.Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    Attachments.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
            oBiz = CreateObject("BizClass.NET")
            ' Audit rows link to the change through the ID column rather than EAModuleID.
            ds = oBiz.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & _
            Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ds.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = System.Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audit")
                Else
                    Audit.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audits")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing

            oBiz = CreateObject("BizClass.NET")
            ds = oBiz.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " &
            Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If ds.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = System.Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If (ds.Tables(0).Rows.Count = 1) Then
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Field")
                Else
                    Attributes.Text = ds.Tables(0).Rows.Count & " " & Application(Session("Language") & " Request Fields")
                End If
            End If
            ds.Dispose()
            oBiz = Nothing
        End If
        ' ChangeID is an untyped local that stays Nothing unless the session holds a locked change
        ' ID, so this branch covers arriving without a change open.
        If ChangeID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You are not currently updating a Change. Please go to the Search page to update a Change. or the Change page to create a new one.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf (ChangeID = -1) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Your current server license has expired. Please contact BeldaLia.biz sales at 555-0100 or 555-0199 or visit our web site at http://www.vendor.example") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' The list is built only on first load; later postbacks rely on the list box's view
            ' state, and the add and delete handlers rebuild it themselves.
            If Not ChangeID Is Nothing And Not Page.IsPostBack Then
                AttachmentList.Items.Clear()
                Dim BeldaLia
                BeldaLia = CreateObject("BeldaLia.biz")
                oRs = BeldaLia.getAttachmentList(ChangeID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If oRs.RecordCount = 0 Then
                    oRs.Close()
                    BeldaLia = Nothing
                Else
                    ' Each stored FileName is a full path. The inner loop cuts the text up to each
                    ' backslash in turn; for example, "D:\Files\Change7\plan.doc" becomes
                    ' "Files\Change7\plan.doc", then "Change7\plan.doc", then "plan.doc". When
                    ' InStr returns 0, Mid(s, 1) leaves the text unchanged and the loop ends.
                    If Not oRs.EOF Then oRs.MoveFirst()
                    While Not oRs.EOF
                        'Parse string to get only the filename and not the full pathname
                        sComp = oRs.Fields("FileName").Value
                        x = 1
                        While x <> 0 'Until no more backslashes in the filename
                            x = InStr(sComp, "\")
                            sComp = Mid(sComp, x + 1)
                        End While
                        AttachmentList.Items.Add(sComp)
                        oRs.MoveNext()
                    End While
                    oRs.Close()
                    BeldaLia = Nothing
                End If
            End If
        End If
Err_Handler:
    End Sub

    ''' <summary>
    ''' Gives each button and link its caption in the session language, using the same
    ''' "&lt;Language&gt; &lt;English text&gt;" keys in application state. It is called only on
    ''' first load for languages other than English.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application(Session("Language") & " Search")
        Change.Text = Application(Session("Language") & " Change")
        ImpactedAreas.Text = Application(Session("Language") & " Impacted Areas")
        Task.Text = Application(Session("Language") & " Tasks")
        Approvals.Text = Application(Session("Language") & " Approvals")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Worklogs.Text = Application(Session("Language") & " Worklogs")
        Finances.Text = Application(Session("Language") & " Finances")
        AddAttachment.Text = Application(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteNo.Text = Application(Session("Language") & " No")
        DeleteYes.Text = Application(Session("Language") & " Yes")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        ChangeConsole.Text = Application(Session("Language") & " Change Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewChange.Text = Application(Session("Language") & " New Change Request")
        CreateNewTask.Text = Application(Session("Language") & " New Task Request")
        Logout.Text = Application(Session("Language") & " Logout")
        SaveToDisk.Text = Application(Session("Language") & " Save to Disk")
        Attributes.Text = Application(Session("Language") & " Request Fields")
    End Sub

    ''' <summary>
    ''' Sets English tooltips only. Other languages get no tooltips from this method.
    ''' </summary>
    Private Sub LoadToolTip()
        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            SearchButton.ToolTip = "Click here to search through Changes"
            Finances.ToolTip = "Click here to view the Finances for this Change"
            Audit.ToolTip = "Click here to view the Audit log for this Change"
            Associations.ToolTip = "Click here to view the Associations for this Change"
        End If
    End Sub

    ''' <summary>
    ''' Saves the uploaded file to the change's folder, records it through saveAttachment, then
    ''' reloads the list and the Attachments count. Unless the rejection message says otherwise, it
    ''' refuses when no change is open, no file was chosen, the type is blocked, or a file with the
    ''' same name already exists.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        Dim Message As String
        Dim FullPath As String
        Dim LastSlashLoc As Integer
        Dim sComp As String
        Dim Path As String
        Dim DestinationCFP As String
        Dim ChangeID
        Dim oRs, oRs2 As ADODB.Recordset
        Dim ds As DataSet
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Handlers that act on data send expired sessions to the login page first.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ChangeID = Session("RecordLockChangeID")
        ' An attachment needs a saved change, because the folder name and the database row both
        ' use its ID.
        If ChangeID Is Nothing Then
            'Change hasn't been saved yet
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " You must be updating a Change in order to save an Attachment. Please save this Change first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf FileInput.PostedFile.FileName = "" Then
            'A file hasn't been attached
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Dim oFileInfo
        oRs2 = New ADODB.Recordset  'define recordset object
        ' Some browsers send the client's full path, so the same backslash-stripping loop as in
        ' Page_Load reduces it to the bare name before any checks or saving.
        FullPath = FileInput.PostedFile.FileName
        'Get only the origianl filename (remove the path)
        sComp = FullPath
        LastSlashLoc = 1
        While LastSlashLoc <> 0 'Until no more backslashes in the filename
            LastSlashLoc = InStr(sComp, "\")
            sComp = Mid(sComp, LastSlashLoc + 1)
        End While
        ' Rejects any name for which IsBlockedAttachment returns True, before anything is written
        ' to disk.
        If IsBlockedAttachment(sComp) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        Path = Server.MapPath(".")
        'Save file to the UNC directory if it doesn't already exist
        FullPath = Session("AttachmentUNC") & "\Change" & ChangeID & "\" & sComp
        ' The return value is not used. The call matters because it throws
        ' UnauthorizedAccessException when the name resolves outside the change folder, which ends
        ' the handler before the save.
        AttachmentFilePath(Session("AttachmentUNC") & "\Change" & ChangeID, sComp)
        ' Existing names are never overwritten; the user must delete the old attachment first. The
        ' folder is created on the first upload for a change.
        If System.IO.File.Exists(FullPath) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " A file by this name is already attached to the Change. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If System.IO.Directory.Exists(Session("AttachmentUNC") & "\Change" & ChangeID) = False Then
                System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Change" & ChangeID)
            End If
        End If
        ' Writes the upload to disk before the database row is added, so the row always refers to
        ' a file that was saved.
        FileInput.PostedFile.SaveAs(FullPath)
        ' Positional record for saveAttachment: index 0 is the module, 1 the change ID, 2 the
        ' path, 3 the timestamp and 4 the size in bytes; index 5 is left empty.
        Dim arrHist(5)
        arrHist(0) = "Change"
        arrHist(1) = Session("RecordLockChangeID")
        ' Doubling single quotes lets the path sit inside a SQL string literal; for example,
        ' "O'Hara.doc" is stored in the array as "O''Hara.doc".
        arrHist(2) = Replace(FullPath, "'", "''") 'Attachment Filename/path
        ' When server time is enabled, the timestamp comes from the business component instead of
        ' the web server clock.
        If Session("ServerTime") = "Enabled" Then
            arrHist(3) = GetServerTime()
        Else
            arrHist(3) = Now()
        End If
        arrHist(4) = FileInput.PostedFile.ContentLength 'Size of the attachment
        Dim roBiz
        roBiz = CreateObject("BeldaLia.biz")
        Message = roBiz.saveAttachment(arrHist, Session("LoginType"), Session("LoginID"), Session.SessionID)
        roBiz = Nothing
        AttachmentList.Items.Clear()
        Dim BeldaLia
        BeldaLia = CreateObject("BeldaLia.biz")
        oRs2 = BeldaLia.getAttachmentList(ChangeID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' If the reload returns no rows, the handler exits here and the Attachments count below is
        ' not refreshed.
        If oRs2.RecordCount = 0 Then
            oRs2.Close()
            BeldaLia = Nothing
            Exit Sub
        Else
            oRs2.MoveFirst()
            While Not oRs2.EOF
                'Parse string to get only the filename and not the full pathname
                sComp = oRs2.Fields("FileName").Value
                LastSlashLoc = 1
                While LastSlashLoc <> 0 'Until no more backslashes in the filename
                    LastSlashLoc = InStr(sComp, "\")
                    sComp = Mid(sComp, LastSlashLoc + 1)
                End While
                AttachmentList.Items.Add(sComp)
                oRs2.MoveNext()
            End While
            oRs2.Close()
            BeldaLia = Nothing
        End If
        ' Refreshes only the Attachments count, because that is the only count an upload changes.
        ' This caption uses a fixed English suffix, not the application-state lookup.
        ds = New DataSet()
        Dim oBiz
        oBiz = CreateObject("BizClass.NET")
        ds = oBiz.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & _
        Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Attachments.ForeColor = System.Drawing.Color.DarkBlue
            Attachments.Font.Bold = True
            If (ds.Tables(0).Rows.Count = 1) Then
                Attachments.Text = ds.Tables(0).Rows.Count & " Attachment"
            Else
                Attachments.Text = ds.Tables(0).Rows.Count & " Attachments"
            End If
        End If
        ds.Dispose()
        oBiz = Nothing
Err_Handler:
    End Sub

    ''' <summary>
    ''' First step of deleting. It requires a selection, then turns the button into an "Are you
    ''' sure?" prompt, disables it and shows Yes/No, so that only DeleteYes_Click deletes.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        DeleteAttachment.Text = Application(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Visible = True
        DeleteNo.Visible = True
Err_Handler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation and puts the delete button back the way Translate sets it up.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False
Err_Handler:
    End Sub

    ''' <summary>
    ''' Second step of deleting. It removes the database row whose FileName equals the full stored
    ''' path, deletes the file, reloads the list and resets the confirmation buttons. Whether it
    ''' succeeds or fails, it then refreshes the Attachments count.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim oRs As ADODB.Recordset
        oRs = New ADODB.Recordset  'define recordset object
        Dim ChangeID
        Dim sReturn, sSQL, sComp As String
        ChangeID = Session("RecordLockChangeID")
        ' Resolves the selected name inside the change folder. A missing selection or a name that
        ' resolves outside the folder throws here, and with trapping on this goes to Err_Handler.
        Dim AttachmentFile As String = AttachmentFilePath(Session("AttachmentUNC") & "\Change" & Session("RecordLockChangeID"), AttachmentList.SelectedItem.Text)
        ' The filter must rebuild the exact path AddAttachment_Click stored,
        ' <AttachmentUNC>\Change<ID>\<name>, with single quotes doubled for the SQL literal.
        sSQL = "EAModule = 'Change' And EAModuleID = " & ChangeID & " and Filename = '" & Session("AttachmentUNC") & "\Change" & _
        Session("RecordLockChangeID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"
        Dim roBiz
        roBiz = CreateObject("BeldaLia.biz")
        sReturn = roBiz.EADelete("Attachments", sSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        roBiz = Nothing
        'Delete the original file from the change directory
        System.IO.File.Delete(AttachmentFile)


        AttachmentList.Items.Clear()
        Dim BeldaLia
        BeldaLia = CreateObject("BeldaLia.biz")
        oRs = BeldaLia.getAttachmentList(ChangeID, "Change", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' There is no RecordCount check here; the EOF test alone handles an empty list, for
        ' example after the last attachment is deleted.
        If Not oRs.EOF Then oRs.MoveFirst()
        While Not oRs.EOF
            'Parse string to get only the filename and not the full pathname
            sComp = oRs.Fields("FileName").Value
            Dim x As Integer
            x = 1
            While x <> 0 'Until no more backslashes in the filename
                x = InStr(sComp, "\")
                sComp = Mid(sComp, x + 1)
            End While
            AttachmentList.Items.Add(sComp)
            oRs.MoveNext()
        End While
        oRs.Close()
        BeldaLia = Nothing
        ' Returns the delete button to its normal state so the next deletion starts again from the
        ' confirmation step.
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False
' Execution also falls through to this label after a successful delete, so Err.Number tells the
' two cases apart. Any error shows the select-an-attachment message.
Err_Handler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
        ' Runs on both paths. If no rows remain, the button keeps its previous caption.
        Dim ds As DataSet
        ds = New DataSet()
        Dim oBiz
        oBiz = CreateObject("BizClass.NET")
        ds = oBiz.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & _
        Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If ds.Tables(0).Rows.Count > 0 Then
            Attachments.ForeColor = System.Drawing.Color.DarkBlue
            Attachments.Font.Bold = True
            If (ds.Tables(0).Rows.Count = 1) Then
                Attachments.Text = ds.Tables(0).Rows.Count & " Attachment"
            Else
                Attachments.Text = ds.Tables(0).Rows.Count & " Attachments"
            End If
        End If
        ds.Dispose()
        oBiz = Nothing
    End Sub

    ''' <summary>
    ''' Ends the session before redirecting, so all Session values used by these pages are cleared.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Session.Abandon()
        Response.Redirect("Login.aspx")
Err_Handler:
    End Sub

    ''' <summary>
    ''' Returns the time reported by the business component. When trapping is on and the call fails,
    ''' it returns the web server's Now instead.
    ''' </summary>
    Public Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Dim oBiz
        oBiz = CreateObject("BeldaLia.biz")
        GetServerTime = oBiz.GetServerTime
        oBiz = Nothing
        Exit Function
Err_Handler:
        Return Now
    End Function


    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect(CType(Session("ConsolePage"), String))
Err_Handler:
    End Sub
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeAudit.aspx")
Err_Handler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeAssociations.aspx")
Err_Handler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeProfile.aspx")
Err_Handler:
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangePassword.aspx")
Err_Handler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeSearch.aspx")
Err_Handler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeFinance.aspx")
Err_Handler:
    End Sub
    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Change.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("Change.aspx")
Err_Handler:
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeImpactedAreas.aspx")
Err_Handler:
    End Sub

    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeTasks.aspx")
Err_Handler:
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeApprovals.aspx")
Err_Handler:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeWorklog.aspx")
Err_Handler:
    End Sub
    ''' <summary>
    ''' Sets the session flag "StartNewChange" to "True" before going to Change.aspx.
    ''' </summary>
    Private Sub CreateNewChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewChange.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")
Err_Handler:
    End Sub

    ''' <summary>
    ''' Sets the session flag "StartNewTask" to "True" before going to Task.aspx.
    ''' </summary>
    Private Sub CreateNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewTask.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")
Err_Handler:
    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        Response.Redirect("ChangeConsole.aspx")
    End Sub
    ''' <summary>
    ''' Opens the selected attachment in a new browser window by writing a script into the response.
    ''' The URL is &lt;AttachmentURL&gt;/Change&lt;ID&gt;/&lt;name&gt;; for example, base "/files",
    ''' change 42 and "plan.doc" give "/files/Change42/plan.doc".
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim AttachmentPath As String
        Dim x, AttachmentFilename As String
        Dim NoOfBackslash As String
        Dim pos As Integer
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        x = Session("AttachmentSelected")
        AttachmentPath = Session("AttachmentURL") & "/Change" & Session("RecordLockChangeID") & "/" & AttachmentList.SelectedItem.Value
        ' Escapes quotes and backslashes so the URL can sit inside the single-quoted JavaScript
        ' string written below.
        AttachmentPath = System.Web.HttpUtility.JavaScriptStringEncode(AttachmentPath)
        ' Response.Write here outputs the script ahead of the rendered page markup.
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & AttachmentPath & "')" & vbLf)
        Response.Write("</script>" & vbLf)
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Streams the selected file as a download instead of opening it. When auditing is enabled, it
    ''' writes an audit row, then ends the response so no page markup follows the file bytes.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        Dim rsBinary() As Byte
        Dim Message
        Dim path As String
        Dim Filename As String
        Dim UNCPathname
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        path = Session("AttachmentURL") & "/Change" & Session("RecordLockChangeID") & "/" & AttachmentList.SelectedItem.Text
        ' This forward-slash path is recorded only as the audit BeforeValue. The file that is sent
        ' comes from AttachmentFilePath on the next line, which also throws for names outside the
        ' change folder.
        UNCPathname = Session("AttachmentUNC") & "/Change" & Session("RecordLockChangeID") & "/" & AttachmentList.SelectedItem.Text
        Dim UNCFile As String = AttachmentFilePath(Session("AttachmentUNC") & "/Change" & Session("RecordLockChangeID"), AttachmentList.SelectedItem.Text)

        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        Filename = System.IO.Path.GetFileName(path)
        ' ClearHeaders and Clear discard every header and all buffered output set so far, so
        ' content type and disposition have to be set again after them.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        ' Only names whose last four characters are "html" in any case get text/plain, so the
        ' browser shows the markup as text; for example, "page.html" matches, while "page.htm",
        ' whose last four characters are ".htm", is sent as application/octet-stream.
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        ' Flushing sends the headers before WriteFile streams the file body from disk.
        Response.Flush()
        Response.WriteFile(UNCFile)

        'Add the event to the audit log
        If Session("Auditing") = "Enabled" Then
            ' Each entry is a "Column = value" fragment for EASave; only indexes 0 to 7 are
            ' filled. The date parts are not zero-padded, so five past nine is written as "9:5".
            Dim arrAudit(255)
            arrAudit(0) = "ID = " & Session("RecordLockChangeID")
            arrAudit(1) = "AuditField = 'Change Attachment'"
            arrAudit(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            arrAudit(3) = "Action = 'Save Attachment to Disk'"
            arrAudit(4) = "EAModule = 'Change'"
            Dim dtNow As Date = Now()
            arrAudit(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            arrAudit(6) = "BeforeValue = '" & UNCPathname & "'"
            arrAudit(7) = "AfterValue = ''"
            'Build AuditHist and call approriate subroutine to save it to the database
            Dim roBiz
            roBiz = CreateObject("BeldaLia.biz")
            Message = roBiz.EASave("Audit", "AuditID", arrAudit, Session("LoginType"), Session("LoginID"), Session.SessionID)
            roBiz = Nothing
        End If
        Response.Flush()
        ' SuppressContent stops the page's rendered markup from being added after the file, and
        ' Response.End finishes the request here.
        Response.SuppressContent = True
        Response.End()

Err_Handler:
        ' Any trapped error in this handler shows the select-an-attachment message.
        If Err.Number <> 0 Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Combines a folder and a file name and returns the full resolved path, throwing
    ''' UnauthorizedAccessException if that path is not inside the folder. GetFullPath normalizes
    ''' both parts, including "/" to "\" and any ".." segments.
    ''' </summary>
    Private Function AttachmentFilePath(ByVal folder As String, ByVal fileName As String) As String
        ' Trailing separators are trimmed and exactly one is added back, so the prefix test below
        ' needs a whole folder match; for example, "D:\Files\Change4\" is not a prefix of
        ' "D:\Files\Change42\a.doc", although "D:\Files\Change4" would be.
        Dim baseDir As String = System.IO.Path.GetFullPath(folder).TrimEnd("\"c, "/"c) & System.IO.Path.DirectorySeparatorChar
        Dim target As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseDir, fileName))
        ' The comparison ignores case, as Windows paths do. A name such as "..\Change9\x.doc"
        ' resolves into a sibling folder and fails this test.
        If Not target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New System.UnauthorizedAccessException()
        End If
        Return target
    End Function

    ''' <summary>
    ''' Redirects to the change's request-fields page, whose button shows the attribute count
    ''' computed in Page_Load.
    ''' </summary>
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        Response.Redirect("ChangeAttributes.aspx")
        Exit Sub
Err_Handler:
    End Sub
End Class
