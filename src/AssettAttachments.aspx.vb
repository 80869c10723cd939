Imports System.IO

Partial Public Class AssettAttachments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Private designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region
    ''' <summary>
    ''' Builds the page on every request: it sends contact logins away, sets the heading and
    ''' culture, and labels the controls on the first load. It fills the attachment list on the
    ''' first load only. On every request it shows how many related records exist for the asset
    ''' being edited. If no asset id is in the session, or the id is -1, it shows a client-side
    ''' message box and stops before any of that loading.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Declared without a type, so it is an Object that stays Nothing unless the session holds
        ' an asset id; the checks below rely on that Nothing.
        Dim RecordLockAssetID
        ' The error trap is set only when Tracing is the string "False". It sends any runtime
        ' error to the empty label at the end, which silently skips the rest of the load. With any
        ' other Tracing value, errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        ' Contact logins, including the LDAP form, may not use this page and are sent to the
        ' console page held in the session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ErrorMessage.Text = ""
        If Not IsNothing(Session("CurrentAsset")) Then
            ' Text comes from Application, keyed by the language name, a space and an English
            ' phrase. For example, Language "French" and CurrentAsset "PC-7" look up "French
            ' Attachments for Asset" and append " PC-7".
            AttachmentLabel.Text = Application(Session("Language") & " Attachments for Asset") & " " & Session("CurrentAsset")
        Else
            AttachmentLabel.Text = Application(Session("Language") & " Asset Attachments")
        End If
        If Not IsNothing(Session("LCID")) Then
            ' An LCID of 0 is skipped, so the session keeps its current culture.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        ' Tooltips and translated texts are set only on the first load; on postbacks the control
        ' texts already set are expected to come back from view state.
        If Not Page.IsPostBack Then
            LoadToolTips()
        End If
        ' Translate runs before the count queries further down, so on a first load any count text
        ' written there replaces the plain translated link text.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If
        Dim objRs As New ADODB.Recordset, strFileName As String, intPos As Integer
        Dim objAttachment
        If Not IsNothing(Session("RecordLockAssetID")) Then
            RecordLockAssetID = Session("RecordLockAssetID")
        End If
        ' Nothing means no asset is locked for editing; -1 is the second reserved value and gets
        ' its own message. Each message is a VBScript MsgBox tag placed in the ErrorMessage label,
        ' so the browser runs it when the page renders.
        If RecordLockAssetID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You are not currently updating an Asset. Please go to the Search tab to update an Asset, or the Asset tab to create a new one.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        ElseIf RecordLockAssetID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Your current server license has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            ' Loading only when not a postback keeps the user's selected item; reloading here
            ' would clear the selection before the button handlers read it.
            If Not RecordLockAssetID Is Nothing And Not Page.IsPostBack Then
                AttachmentList.Items.Clear()
                objAttachment = CreateObject("BeldaLia.biz")
                objRs = objAttachment.getAttachmentList(RecordLockAssetID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If objRs.RecordCount = 0 Then
                    objRs.Close()
                    objAttachment = Nothing
                Else
                    ' Each record's FileName holds a full stored path, and only the bare name is
                    ' listed.
                    If Not objRs.EOF Then objRs.MoveFirst()
                    Do While Not objRs.EOF
                        strFileName = objRs.Fields("FileName").Value
                        intPos = 1
                        ' InStr finds the first backslash and Mid keeps what follows it, so each
                        ' pass drops one folder. When no backslash remains, InStr returns 0 and
                        ' Mid from position 1 returns the whole string, which ends the loop. For
                        ' example, "\\srv\att\Asset12\a.pdf" reduces to "a.pdf".
                        Do While intPos <> 0
                            intPos = InStr(strFileName, "\")
                            strFileName = Mid(strFileName, intPos + 1)
                        Loop
                        AttachmentList.Items.Add(strFileName)
                        objRs.MoveNext()
                    Loop
                    objRs.Close()
                    objAttachment = Nothing
                End If
            End If
        End If
        ' Counts each kind of related record for the locked asset through the COM business object.
        ' A count above zero turns that navigation link dark blue and bold, and its text becomes
        ' the count plus a singular or plural translated word, e.g. "1 License" or "3 Licenses".
        ' With zero rows the link keeps the text it already has.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            Dim dsResults As New DataSet
            ' Components are matched on the asset text in CurrentAsset rather than on the numeric
            ' id, so single quotes in it are doubled for the query string.
            If Not IsNothing(Session("CurrentAsset")) Then
                objAttachment = CreateObject("BizClass.NET")
                dsResults = objAttachment.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If dsResults.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = System.Drawing.Color.DarkBlue
                    Components.Font.Bold = True
                    If dsResults.Tables(0).Rows.Count = 1 Then
                        Components.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Component")
                    Else
                        Components.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Components")
                    End If
                End If
                dsResults.Dispose()
                objAttachment = Nothing
            End If
            objAttachment = CreateObject("BizClass.NET")
            ' The other counts put the numeric RecordLockAssetID directly into the criteria with
            ' no quotes.
            dsResults = objAttachment.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = System.Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Licenses.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " License")
                Else
                    Licenses.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Licenses")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
            objAttachment = CreateObject("BizClass.NET")
            dsResults = objAttachment.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = System.Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attribute")
                Else
                    Attributes.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attributes")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
            objAttachment = CreateObject("BizClass.NET")
            dsResults = objAttachment.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = System.Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Finances.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finance")
                Else
                    Finances.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Finances")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
            objAttachment = CreateObject("BizClass.NET")
            dsResults = objAttachment.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = System.Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Schedule")
                Else
                    Schedule.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Schedules")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
            objAttachment = CreateObject("BizClass.NET")
            ' Associations are counted in both directions: where the asset is the source module
            ' and where it is the associated module.
            dsResults = objAttachment.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Associations.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Association")
                Else
                    Associations.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Associations")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
            objAttachment = CreateObject("BizClass.NET")
            dsResults = objAttachment.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = System.Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachment")
                Else
                    Attachments.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Attachments")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
            objAttachment = CreateObject("BizClass.NET")
            ' Audit rows tie to the asset through a column named ID, not EAModuleID.
            dsResults = objAttachment.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsResults.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = System.Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If dsResults.Tables(0).Rows.Count = 1 Then
                    Audit.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audit")
                Else
                    Audit.Text = dsResults.Tables(0).Rows.Count & " " & Application(Session("Language") & " Audits")
                End If
            End If
            dsResults.Dispose()
            objAttachment = Nothing
        End If
' The success path also falls through to this label, and nothing happens here either way.
err_Handler:
    End Sub
    ''' <summary>
    ''' Only English gets tooltips; for any other language the controls keep whatever tooltips the
    ''' markup gives them.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"

            SearchButton.ToolTip = "Click here to search through Assets"
            Assets.ToolTip = "Click here to create and view an Asset"
            Components.ToolTip = "Click here to view Components for this Asset"
            Attributes.ToolTip = "Click here to view Attributes for this Asset"
            Finances.ToolTip = "Click here to view the Finances for this Asset"
            Schedule.ToolTip = "Click here to view the Attachments for this Asset"
            Audit.ToolTip = "Click here to view the Audit log for this Asset"
            Associations.ToolTip = "Click here to view the Associations for this Asset"
        End If
    End Sub
    ''' <summary>
    ''' Every visible caption is looked up in Application as "&lt;Language&gt; &lt;English
    ''' text&gt;". The heading set here is the plain "Asset Attachments" form and replaces the one
    ''' with the asset name set earlier in Page_Load.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application(Session("Language") & " Search")
        Assets.Text = Application(Session("Language") & " Asset")
        Components.Text = Application(Session("Language") & " Components")
        Attributes.Text = Application(Session("Language") & " Attributes")
        Finances.Text = Application(Session("Language") & " Finances")
        Attachments.Text = Application(Session("Language") & " Attachments")
        Associations.Text = Application(Session("Language") & " Associations")
        Audit.Text = Application(Session("Language") & " Audit")
        Schedule.Text = Application(Session("Language") & " Schedule")
        SaveToDisk.Text = Application(Session("Language") & " Save To Disk")
        AttachmentLabel.Text = Application(Session("Language") & " Asset Attachments")
        AddAttachment.Text = Application(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application(Session("Language") & " Yes")
        DeleteNo.Text = Application(Session("Language") & " No")

        CreateNewComponent.Text = Application(Session("Language") & " Create New Component")
        MainConsole.Text = Application(Session("Language") & " Main Console")
        AssetConsole.Text = Application(Session("Language") & " Asset Console")
        HelpLink.Text = Application(Session("Language") & " Help")
        ChangeSettings.Text = Application(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application(Session("Language") & " Create New Asset")
        Logout.Text = Application(Session("Language") & " Logout")
        Licenses.Text = Application(Session("Language") & " Licenses")
    End Sub
    ''' <summary>
    ''' Saves the uploaded file to the asset's folder, records it through the business object, then
    ''' reloads the list. The name is checked first, then the file type, and then the name is
    ''' checked against files already on disk. Each refusal shows a message and exits without
    ''' writing anything.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        Dim strFileName As String, RecordLockAssetID = Session("RecordLockAssetID"), strName As String, strPathInfo As String, intInStrPos As Integer, strPath As String
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        ' A missing LoggedIn value is taken as a timed-out session and redirects to the login
        ' page.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If RecordLockAssetID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You must be updating an Asset to save an Attachment. Plesae save this Asset first.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        Dim objAttachment
        ' An empty posted name means no file was chosen in the Browse control.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a file to attach by clicking on the Browse button.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        Dim objRs As New ADODB.Recordset
        strPathInfo = FileInput.PostedFile.FileName
        strName = strPathInfo
        intInStrPos = 1
        Do While intInStrPos <> 0
            intInStrPos = InStr(strName, "\")
            strName = Mid(strName, intInStrPos + 1)
        Loop
        ' Refuses empty names, "." and "..", and names with invalid file-name characters, so the
        ' name stays a single entry inside the asset folder.
        If Not IsPlainFileName(strName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a file to attach by clicking on the Browse button.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' Names that IsBlockedAttachment flags are refused, with a fixed English message rather
        ' than a translated one.
        If IsBlockedAttachment(strName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        strPath = Server.MapPath(".")
        ' Storage path is AttachmentUNC, then "\Asset" plus the id, then the name; asset 42 and
        ' a.pdf give <AttachmentUNC>\Asset42\a.pdf. DeleteYes_Click and SaveToDisk_Click rebuild
        ' the same path.
        strPathInfo = Session("AttachmentUNC") & "\Asset" & RecordLockAssetID & "\" & strName
        ' Duplicates are found by checking the file on disk, not the database, and the user must
        ' delete the old file first.
        If System.IO.File.Exists(strPathInfo) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " A file by this name is already attached to the Asset. Delete the original before adding this new file of the same name.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            ' The folder for each asset is created when that asset gets its first attachment.
            If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\Asset" & RecordLockAssetID) Then
                System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Asset" & RecordLockAssetID)
            End If
            FileInput.PostedFile.SaveAs(strPathInfo)
            Dim strResults As String
            ' The array has six slots, 0 to 5. Slots 0 to 4 hold the module, the asset id, the
            ' full path with quotes doubled, the timestamp and the size in bytes. Slot 5 is left
            ' empty.
            Dim saParms(5) As Object
            saParms(0) = "Asset"
            saParms(1) = Session("RecordLockAssetID")
            saParms(2) = Replace(strPathInfo, "'", "''")
            ' With ServerTime "Enabled", the time comes from the business object; GetServerTime
            ' falls back to the web server's clock if that call fails under the error trap.
            If Session("ServerTime") = "Enabled" Then
                saParms(3) = GetServerTime()
            Else
                saParms(3) = Now()
            End If
            saParms(4) = FileInput.PostedFile.ContentLength
            objAttachment = CreateObject("BeldaLia.biz")
            strResults = objAttachment.saveAttachment(saParms, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objAttachment = Nothing
        End If
        ' The list is rebuilt from the stored records, so the new file appears in the same order
        ' and form as on a first load.
        AttachmentList.Items.Clear()
        objAttachment = CreateObject("BeldaLia.biz")
        objRs = objAttachment.getAttachmentList(RecordLockAssetID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRs.RecordCount = 0 Then
            objRs.Close()
            objAttachment = Nothing
        Else
            ' MoveFirst runs with no EOF check because the RecordCount test above has already
            ' shown there are rows.
            objRs.MoveFirst()
            Do While Not objRs.EOF
                strFileName = objRs.Fields("FileName").Value
                intInStrPos = 1
                Do While intInStrPos <> 0
                    intInStrPos = InStr(strFileName, "\")
                    strFileName = Mid(strFileName, intInStrPos + 1)
                Loop
                AttachmentList.Items.Add(strFileName)
                objRs.MoveNext()
            Loop
            objRs.Close()
            objAttachment = Nothing
        End If
err_Handler:
    End Sub
    ''' <summary>
    ''' First step of a two-step delete. It changes nothing on disk; it only swaps the button into
    ''' an "Are you sure?" state and enables Yes and No. DeleteYes_Click does the deleting.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        Else
            DeleteAttachment.Text = Application(Session("Language") & " Are you sure?")
            DeleteAttachment.Enabled = False
            DeleteYes.Enabled = True
            DeleteNo.Enabled = True
        End If
err_Handler:
    End Sub
    ''' <summary>
    ''' Cancels the confirmation by putting the Delete button back to its normal text and disabling
    ''' Yes and No.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
err_Handler:
    End Sub
    ''' <summary>
    ''' Deletes the selected attachment's record and file, then reloads the list. The record is
    ''' removed first and the file after it. The handler label at the end runs on every path and
    ''' resets the confirmation buttons.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        Dim strFileName As String, RecordLockAssetID As Object, strDeleteCriteria As String, intInStrPos As Integer, strResults As String
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim objRs As New ADODB.Recordset
        ' The selected text is checked again with IsPlainFileName, because it is used to build
        ' both a query value and a file path.
        If IsNothing(AttachmentList.SelectedItem) OrElse Not IsPlainFileName(AttachmentList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        RecordLockAssetID = Session("RecordLockAssetID")
        ' The criteria must match the FileName value written by AddAttachment_Click exactly. That
        ' value has the same UNC\Asset<id>\name form, with single quotes in the name doubled.
        strDeleteCriteria = "EAModule = 'Asset' And EAModuleID = " & RecordLockAssetID & " and Filename = '" & Session("AttachmentUNC") & "\Asset" & Session("RecordLockAssetID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"
        Dim objAttachment
        objAttachment = CreateObject("BeldaLia.biz")
        strResults = objAttachment.EADelete("Attachments", strDeleteCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objAttachment = Nothing
        File.Delete(Session("AttachmentUNC") & "\Asset" & Session("RecordLockAssetID") & "\" & AttachmentList.SelectedItem.Text)
        AttachmentList.Items.Clear()
        objAttachment = CreateObject("BeldaLia.biz")
        objRs = objAttachment.getAttachmentList(RecordLockAssetID, "Asset", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' There is no RecordCount check here; when the last attachment was deleted, the recordset
        ' is at EOF and the loop simply adds nothing.
        If Not objRs.EOF Then objRs.MoveFirst()
        Do While Not objRs.EOF
            strFileName = objRs.Fields("FileName").Value
            intInStrPos = 1
            Do While intInStrPos <> 0
                intInStrPos = InStr(strFileName, "\")
                strFileName = Mid(strFileName, intInStrPos + 1)
            Loop
            AttachmentList.Items.Add(strFileName)
            objRs.MoveNext()
        Loop
        objRs.Close()
        objAttachment = Nothing
' Reached on both success and a trapped error, so the Delete, Yes and No buttons are always reset.
' Err.Number is nonzero only when an error sent control here.
err_Handler:
        DeleteAttachment.Text = Application(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub
    ''' <summary>
    ''' Abandoning the session drops all session values before the login page loads.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Session.Abandon()
        Response.Redirect("Login.aspx")
err_Handler:
    End Sub
    ''' <summary>
    ''' Returns the business object's time. When the error trap is active and that call fails, the
    ''' label below returns the local Now instead. The label differs from the GoTo target only in
    ''' case, which VB ignores.
    ''' </summary>
    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Dim bizObject
        bizObject = CreateObject("BeldaLia.biz")
        GetServerTime = bizObject.GetServerTime()
        bizObject = Nothing
        Exit Function
Err_Handler:
        Return Now
    End Function
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect(Session("ConsolePage"))
err_Handler:
    End Sub
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("Attachments.aspx")
err_Handler:
    End Sub
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetAudit.aspx")
err_Handler:
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetAssociations.aspx")
err_Handler:
    End Sub
    Private Sub AssetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("Asset.aspx")
err_Handler:
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("ChangeProfile.aspx")
err_Handler:
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("ChangePassword.aspx")
err_Handler:
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetSearch.aspx")
err_Handler:
    End Sub
    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Assets.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("Asset.aspx")
err_Handler:
    End Sub
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetComponents.aspx")
err_Handler:
    End Sub
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetAttributes.aspx")
err_Handler:
    End Sub
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetFinance.aspx")
err_Handler:
    End Sub
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Response.Redirect("AssetSchedule.aspx")
err_Handler:
    End Sub
    ''' <summary>
    ''' Clears the asset lock and highlight keys, then sets StartNewAsset and CreateNewAsset to
    ''' "True" before going to Asset.aspx. Each flag is removed before it is added.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")
err_Handler:
    End Sub
    ''' <summary>
    ''' Clears the component lock keys and sets StartNewComponent to "True" before going to
    ''' Component.aspx.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        Response.Redirect("Component.aspx")
err_Handler:
    End Sub
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub
    ''' <summary>
    ''' Streams the selected file to the browser as a download. The file is read from the
    ''' AttachmentUNC folder for the locked asset, not from the URL path.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        If Session("Tracing") = "False" Then On Error GoTo err_Handler
        ' The selection is checked before the login test, so a timed-out session with no selection
        ' gets the message rather than the redirect.
        If IsNothing(AttachmentList.SelectedItem) OrElse Not IsPlainFileName(AttachmentList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim strFile As String = Session("AttachmentURL") & "/Asset" & Session("RecordLockAssetID") & "/" & AttachmentList.SelectedItem.Text, strRelativeFilePath
        ' Forward slashes are used here, while the other handlers use backslashes.
        strRelativeFilePath = Session("AttachmentUNC") & "/Asset" & Session("RecordLockAssetID") & "/" & AttachmentList.SelectedItem.Text
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        Dim strFileName As String
        strFileName = Path.GetFileName(strFile)
        ' ClearHeaders discards the content type and disposition set just above, so both are set
        ' again after clearing.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        ' "attachment" in Content-Disposition makes the browser save the file, under the listed
        ' name, instead of showing it.
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        Response.Flush()
        Response.WriteFile(strRelativeFilePath)
        On Error GoTo 0 ' Response.End ends the request by an exception; no handler may swallow it
        Response.End()
err_Handler:
        ' A trapped error that happens before Response.End, such as a failed WriteFile, ends up
        ' here and shows the message.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to Save to Disk.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub
    ''' <summary>
    ''' Opens the selected attachment in a new browser window. Script written into the response
    ''' calls window.open with the AttachmentURL path for the locked asset and the selected item's
    ''' value.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim strFile As String, strName As String
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        strName = Session("AttachmentSelected")
        strFile = Session("AttachmentURL") & "/Asset" & Session("RecordLockAssetID") & "/" & AttachmentList.SelectedItem.Value
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and control characters, so the path cannot end the
        ' quoted script string early.
        Response.Write("window.open('" + System.Web.HttpUtility.JavaScriptStringEncode(strFile) + "')" & vbLf)
        Response.Write("</script>" & vbLf)
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub
    ''' <summary>
    ''' True only for a non-empty name that is not "." or ".." and has no invalid file-name
    ''' characters. For example, "a.pdf" passes, while "..", "" and "x/y" fail; "/" is one of the
    ''' invalid characters.
    ''' </summary>
    Private Function IsPlainFileName(ByVal strName As String) As Boolean
        Return Not String.IsNullOrEmpty(strName) AndAlso strName <> "." AndAlso strName <> ".." AndAlso strName.IndexOfAny(Path.GetInvalidFileNameChars()) < 0
    End Function
    ''' <summary>
    ''' Help goes straight to the help console, with no session or login check.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Goes to the licenses page for the asset, with no session check.
    ''' </summary>
    Protected Sub Licenses_Click(sender As Object, e As EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub
End Class
