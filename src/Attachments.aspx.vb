Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing

''' <summary>
''' Lists, uploads, opens, downloads and deletes file attachments for the incident whose ID is in
''' Session("RecordLockIncidentID"). Each file is stored under Session("AttachmentUNC") in a
''' per-incident folder named "i" plus the ID. A matching record holding the full stored path is
''' kept through a late-bound object's EAGet, EASave, EADelete and saveAttachment calls. Page_Load
''' fills the list on the first request and puts record counts on the tab buttons; the add and
''' delete handlers change disk and records, then rebuild the list from the records. Deleting takes
''' two clicks: DeleteAttachment enables DeleteYes and DeleteNo, and only DeleteYes removes
''' anything.
''' </summary>
Public Class Attachments
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds bare file names with no folder part; DeleteYes_Click, ShowAttachment_Click and
    ''' SaveToDisk_Click rebuild the full path from the selected name and the session settings.
    ''' </summary>
    Protected WithEvents AttachmentList As System.Web.UI.WebControls.ListBox
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Enabled only while a delete is waiting for confirmation; DeleteAttachment_Click turns it on,
    ''' and DeleteNo_Click and DeleteYes_Click turn it off again.
    ''' </summary>
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The browser file picker whose PostedFile AddAttachment_Click saves to disk.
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
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Like AttachmentsButton, Approvals, Attributes, ImpactedAreas and Associations, Page_Load may
    ''' replace its text with a record count and make it bold dark blue.
    ''' </summary>
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Incident As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As System.Web.UI.WebControls.Button
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Cleared at the start of every load; handlers put a client-side VBScript MsgBox script block
    ''' in it to show a message after the page renders.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

#End Region

    ''' <summary>
    ''' Checks the session, sets the label and culture, fills the attachment list on the first
    ''' request, then queries six related tables so each tab button can show how many records the
    ''' incident has.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim IncidentID

        ' Errors jump to ErrorHandler only when Session("Tracing") is the string "False"; with any
        ' other value, runtime errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Contact logins are always sent back to their console page, so only agent-type logins
        ' reach the code below.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        If IsNothing(Session("RecordLockIncidentID")) = False Then
            ' Builds a heading such as "<Attachments text> <for Incident text> 42". Each piece is
            ' looked up in Application under the key "<Language> <English phrase>".
            AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments") & " " & Application.Item(Session("Language") & " for Incident") & " " & Session("RecordLockIncidentID")
        Else
            AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments")
        End If

        If IsNothing(Session("LCID")) = False Then
            ' A stored LCID of 0 is skipped, so the session keeps its default culture rather than
            ' being set to an invalid locale.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        If Page.IsPostBack = False Then
            ' Tooltips are set only on the first request; view state carries them across
            ' postbacks.
            LoadToolTip()
        End If

        If IsNothing(Session("RecordLockIncidentID")) = False Then
            IncidentID = Session("RecordLockIncidentID")
        End If


        ' With no incident selected, the page stops here, so the list stays empty and the tab
        ' buttons keep their default texts.
        If IncidentID Is Nothing Then
            Return

        ElseIf IncidentID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' The list is filled only on the first request. On postbacks the ListBox keeps its items
        ' through view state, and the add and delete handlers reload it themselves after they
        ' change the records.
        If Not (IncidentID Is Nothing) And (Page.IsPostBack = False) Then
            AttachmentList.Items.Clear()
            Dim objAttachments As Object
            objAttachments = CreateObject("BizClass.NET")
            Dim AttachmentDS As DataSet
            ' Reads the FileName column of every attachment record for this incident, up to 9999
            ' rows, sorted by stored path.
            AttachmentDS = objAttachments.EAGet("Attachments", "FileName", "EAModule='Incident' and EAModuleID = " & IncidentID, 9999, "FileName Asc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)
            Dim Attachment As DataRow
            Dim CurVal As String
            Dim StrLoc As Integer

            For Each Attachment In AttachmentDS.Tables(0).Rows

                CurVal = Attachment.Item("FileName").ToString()
                ' StrLoc starts at 1 only so that the loop runs at least once.
                StrLoc = 1

                ' Cuts the text after each backslash until none is left. Example:
                ' "C:\a\i42\report.doc" becomes "a\i42\report.doc", then "i42\report.doc", then
                ' "report.doc". InStr then returns 0, Mid(CurVal, 1) leaves the name unchanged,
                ' and the loop ends.
                While StrLoc <> 0
                    StrLoc = InStr(CurVal, "\")
                    CurVal = Mid(CurVal, StrLoc + 1)
                End While
                AttachmentList.Items.Add(CurVal)

            Next

            AttachmentDS.Dispose()
        End If

        Dim objWorklogs As Object
        objWorklogs = CreateObject("BizClass.NET")
        Dim WorklogsDS As DataSet
        ' Counts this incident's worklog rows, up to 999. The five blocks after it follow the same
        ' pattern for other tables.
        WorklogsDS = objWorklogs.EAGet("IncidentWorkLog", "IncidentID", "IncidentID = " & Session("RecordLockIncidentID"), 999, "WorkLogDate Desc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)

        ' With zero rows the button keeps its designer text and style. With one row it shows, for
        ' example, "1 Worklog"; with more it uses the plural key.
        If WorklogsDS.Tables(0).Rows.Count > 0 Then
            Me.Worklogs.ForeColor = Color.DarkBlue
            Me.Worklogs.Font.Bold = True

            If WorklogsDS.Tables(0).Rows.Count = 1 Then
                Me.Worklogs.Text = WorklogsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
            Else
                Me.Worklogs.Text = WorklogsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
            End If
        End If
        WorklogsDS.Dispose()

        objWorklogs = Nothing

        ' The variable named objWorklogs is reused for each remaining query, and a new object is
        ' created every time.
        objWorklogs = CreateObject("BizClass.NET")
        Dim AttachmentsDS As DataSet
        ' This count repeats the attachment query made above but selects only EAModuleID, so its
        ' row count equals the number of list entries.
        AttachmentsDS = objWorklogs.EAGet("Attachments", "EAModuleID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)

        If AttachmentsDS.Tables(0).Rows.Count > 0 Then
            Me.AttachmentsButton.ForeColor = Color.DarkBlue
            Me.AttachmentsButton.Font.Bold = True

            If AttachmentsDS.Tables(0).Rows.Count = 1 Then
                Me.AttachmentsButton.Text = AttachmentsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                Me.AttachmentsButton.Text = AttachmentsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        AttachmentsDS.Dispose()

        objWorklogs = Nothing

        objWorklogs = CreateObject("BizClass.NET")
        Dim ApprovalsDS As DataSet
        ApprovalsDS = objWorklogs.EAGet("Approval", "ApprovalID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)

        If ApprovalsDS.Tables(0).Rows.Count > 0 Then
            Me.Approvals.ForeColor = Color.DarkBlue
            Me.Approvals.Font.Bold = True

            If ApprovalsDS.Tables(0).Rows.Count = 1 Then
                Me.Approvals.Text = ApprovalsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
            Else
                Me.Approvals.Text = ApprovalsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        ApprovalsDS.Dispose()

        objWorklogs = Nothing

        objWorklogs = CreateObject("BizClass.NET")
        Dim AttributesDS As DataSet
        AttributesDS = objWorklogs.EAGet("Attribute", "AttributeID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)

        If AttributesDS.Tables(0).Rows.Count > 0 Then
            Me.Attributes.ForeColor = Color.DarkBlue
            Me.Attributes.Font.Bold = True

            If AttributesDS.Tables(0).Rows.Count = 1 Then
                Me.Attributes.Text = AttributesDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
            Else
                Me.Attributes.Text = AttributesDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
            End If
        End If
        AttributesDS.Dispose()

        objWorklogs = Nothing


        objWorklogs = CreateObject("BizClass.NET")
        Dim ImpactedAreasDS As DataSet
        ImpactedAreasDS = objWorklogs.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID"), 999, "EAModuleID Desc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)

        If ImpactedAreasDS.Tables(0).Rows.Count > 0 Then
            Me.ImpactedAreas.ForeColor = Color.DarkBlue
            Me.ImpactedAreas.Font.Bold = True

            If ImpactedAreasDS.Tables(0).Rows.Count = 1 Then
                Me.ImpactedAreas.Text = ImpactedAreasDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
            Else
                Me.ImpactedAreas.Text = ImpactedAreasDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
            End If
        End If
        ImpactedAreasDS.Dispose()

        objWorklogs = Nothing

        objWorklogs = CreateObject("BizClass.NET")
        Dim AssociationsDS As DataSet
        ' Associations are counted from either side, so the incident is matched whether it is the
        ' source or the associated record.
        AssociationsDS = objWorklogs.EAGet("Association", "AssociationID", "(EAModule = 'Incident' and EAModuleID = " & Session("RecordLockIncidentID") & ") Or (AssociatedEAModule = 'Incident' and AssociatedEAModuleID = " & Session("RecordLockIncidentID") & ")", 999, "AssociationID Desc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)

        If AssociationsDS.Tables(0).Rows.Count > 0 Then
            Me.Associations.ForeColor = Color.DarkBlue
            Me.Associations.Font.Bold = True

            If AssociationsDS.Tables(0).Rows.Count = 1 Then
                Me.Associations.Text = AssociationsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
            Else
                Me.Associations.Text = AssociationsDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
            End If
        End If
        AssociationsDS.Dispose()

        objWorklogs = Nothing


        ' This runs after the count blocks. On a non-English first request, the tab texts set
        ' above are replaced by the plain translated labels, while their bold font and colour
        ' stay.
        If (Session("Language") <> "English") And (Not Page.IsPostBack) Then
            Me.Translate()
        End If

        ' Exits before ErrorHandler so that normal completion does not fall into the label.
        Exit Sub

' Errors caught here end the load silently, with no message to the user.
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Saves the uploaded file to the incident's folder, records it, reloads the list and
    ''' optionally writes an audit row. Every rejection shows a message and returns before anything
    ''' is written.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles AddAttachment.Click

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' A missing LoggedIn value means the session has ended. Response.Redirect ends the
        ' response, so nothing below runs.
        If Session("LoggedIn") Is Nothing Then     'they have been logged out....
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim RecordLockIncidentID As Object
        RecordLockIncidentID = Session("RecordLockIncidentID")

        If RecordLockIncidentID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating an Incident to save an Attachment. Please save this Incident first.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' An empty posted file name means the Browse button was never used to pick a file.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        Dim PostedFileName As String = FileInput.PostedFile.FileName
        Dim CurVal As String
        Dim StrLoc As Integer

        CurVal = PostedFileName
        StrLoc = 1

        ' PostedFile.FileName can carry the client's full path. The backslash loop and
        ' Path.GetFileName together leave only the final name, for example "report.doc".
        While StrLoc <> 0
            StrLoc = InStr(CurVal, "\")
            CurVal = Mid(CurVal, StrLoc + 1)
        End While

        CurVal = Path.GetFileName(CurVal)

        ' The stripped name is tested, so the check sees the real extension and not a client
        ' folder name.
        If IsBlockedAttachment(CurVal) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        Dim CurrentDirectory As String
        CurrentDirectory = Server.MapPath(".")

        ' Builds the server path "<AttachmentUNC>\i<ID>\<name>". For ID 42 and "a.txt" this gives
        ' "<AttachmentUNC>\i42\a.txt". DeleteYes_Click rebuilds the same string to find the
        ' record, so the two must stay in step.
        PostedFileName = Session("AttachmentUNC") & "\i" & RecordLockIncidentID & "\" & CurVal

        ' Existing files are never overwritten. The user must delete the old attachment first,
        ' which keeps one record per path.
        If File.Exists(PostedFileName) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " A file by this name is already attached to the Incident. Please delete the original before adding this new file of the same name.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' The per-incident folder is created on the first upload for that incident.
        If Directory.Exists(Session("AttachmentUNC") & "\i" & RecordLockIncidentID) = False Then
            Directory.CreateDirectory(Session("AttachmentUNC") & "\i" & RecordLockIncidentID)
        End If

        ' The file is written before the record is saved. If saving fails with tracing off,
        ' ErrorHandler is reached and no record is added.
        FileInput.PostedFile.SaveAs(PostedFileName)

        ' Slots: 0 the module, 1 the incident ID, 2 the full server path with single quotes
        ' doubled for the SQL text, 3 the current time, 4 the size in bytes.
        Dim ArgumentArray(5)
        ArgumentArray(0) = "Incident"
        ArgumentArray(1) = Session("RecordLockIncidentID")
        ArgumentArray(2) = Replace(PostedFileName, "'", "''")
        ArgumentArray(3) = Now()
        ArgumentArray(4) = FileInput.PostedFile.ContentLength

        Dim Ret As String
        Dim objAttachment
        objAttachment = CreateObject("BizClass.NET")
        Ret = objAttachment.saveAttachment(ArgumentArray, _
                                            Session("LoginType"), Session("LoginID"), _
                                                Session.SessionID)
        objAttachment = Nothing

        ' The list is rebuilt from the records, not from disk, so it shows the new entry only if
        ' saveAttachment stored it.
        AttachmentList.Items.Clear()
        Dim objAttachments As Object
        objAttachments = CreateObject("BizClass.NET")
        Dim AttachmentDS As DataSet
        AttachmentDS = objAttachments.EAGet("Attachments", "FileName", "EAModule='Incident' and EAModuleID = " & RecordLockIncidentID, 9999, "FileName Asc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)
        Dim Attachment As DataRow

        For Each Attachment In AttachmentDS.Tables(0).Rows

            CurVal = Attachment.Item("FileName").ToString()
            StrLoc = 1

            While StrLoc <> 0
                StrLoc = InStr(CurVal, "\")
                CurVal = Mid(CurVal, StrLoc + 1)
            End While
            AttachmentList.Items.Add(CurVal)

        Next

        AttachmentDS.Dispose()

        If Session("Auditing") = "Enabled" Then
            ' Each slot holds one "Column = value" expression for EASave; only slots 0 to 7 are
            ' filled.
            Dim AuditArgument(255)

            AuditArgument(0) = "ID = " & Session("RecordLockIncidentID")
            AuditArgument(1) = "AuditField = '" & "Incident Attachment" & "'"
            AuditArgument(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditArgument(3) = "Action = 'Add Attachment'"
            AuditArgument(4) = "EAModule = 'Incident'"
            Dim dtNow As Date = Now()
            ' Parts are not zero-padded: a time of 9:05:03 is written as "9:5:3", and months and
            ' days below 10 likewise have one digit.
            AuditArgument(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            ' The full stored path goes into BeforeValue and AfterValue is left empty for an add.
            AuditArgument(6) = "BeforeValue = '" & Replace(PostedFileName, "'", "''") & "'"
            AuditArgument(7) = "AfterValue = '" & "" & "'"

            objAttachments = CreateObject("BizClass.NET")
            Ret = objAttachments.EASave("Audit", "AuditID", AuditArgument, _
                        Session("LoginType"), Session("LoginID"), _
                            Session.SessionID)

            objAttachments = Nothing
        End If

' Successful runs also fall through to this label; caught errors end the handler with no message.
ErrorHandler:
    End Sub

    ''' <summary>
    ''' First step of the delete confirmation: it removes nothing, it only locks this button and
    ''' enables DeleteYes and DeleteNo.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then     'they have been logged out....
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' A selection is needed here, and DeleteYes_Click reads the selection on the next
        ' postback.
        If IsNothing(AttachmentList.SelectedItem) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' The button is disabled while the question is pending, so only Yes or No can continue.
        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Cancels a pending delete by putting the buttons back to the state they had before
    ''' DeleteAttachment_Click.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then     'they have been logged out....
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes the selected attachment's record, deletes its file, reloads the list and resets the
    ''' confirmation buttons. If nothing is selected, reading SelectedItem.Text raises an error;
    ''' with tracing off, ErrorHandler then shows the "select an Attachment" message.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then     'they have been logged out....
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim CurVal As String
        Dim StrLoc As Integer
        Dim Ret As String
        Dim RecordLockIncidentID As Object
        RecordLockIncidentID = Session("RecordLockIncidentID")

        ' Accepts only a bare file name. If the text contains a folder separator, GetFileName
        ' returns a shorter string and the delete is refused.
        If Path.GetFileName(AttachmentList.SelectedItem.Text) <> AttachmentList.SelectedItem.Text Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        Dim Criteria As String

        ' Matches the record by the full path stored at upload time, with quotes doubled. For ID
        ' 42 and "a.txt" the filter ends with "Filename = '<AttachmentUNC>\i42\a.txt'".
        Criteria = "EAModule = 'Incident' And EAModuleID = " & RecordLockIncidentID & " and Filename = '" & Session("AttachmentUNC") & "\i" & Session("RecordLockIncidentID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

        Dim objAttachments As Object
        objAttachments = CreateObject("BizClass.NET")
        Ret = objAttachments.EADelete("Attachments", _
                    Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objAttachments = Nothing

        ' The file is deleted after its record, using the same path without the quote doubling.
        File.Delete(Session("AttachmentUNC") & "\i" & Session("RecordLockIncidentID") & "\" & AttachmentList.SelectedItem.Text)

        AttachmentList.Items.Clear()
        objAttachments = CreateObject("BizClass.NET")
        Dim AttachmentDS As DataSet
        AttachmentDS = objAttachments.EAGet("Attachments", "FileName", "EAModule='Incident' and EAModuleID = " & RecordLockIncidentID, 9999, "FileName Asc", _
                                Session("LoginType"), Session("LoginID"), _
                                Session.SessionID)
        Dim Attachment As DataRow

        For Each Attachment In AttachmentDS.Tables(0).Rows

            CurVal = Attachment.Item("FileName").ToString()
            StrLoc = 1

            While StrLoc <> 0
                StrLoc = InStr(CurVal, "\")
                CurVal = Mid(CurVal, StrLoc + 1)
            End While
            AttachmentList.Items.Add(CurVal)

        Next

        AttachmentDS.Dispose()

        ' Restores the buttons to their state before the confirmation, as DeleteNo_Click does.
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

' Successful runs also reach this label. Err.Number is 0 then, so the message is shown only after
' a caught error.
ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' The session is abandoned first, so the login page starts with no session values.
        Session.Abandon()
        Response.Redirect("Login.aspx")


ErrorHandler:
    End Sub

    ''' <summary>
    ''' The navigation handlers below each send the browser to another page. Response.Redirect ends
    ''' the current response.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect(Session("ConsolePage"))


ErrorHandler:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Audit.aspx")


ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("IncidentAssociations.aspx")


ErrorHandler:
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangeProfile.aspx")


ErrorHandler:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("ChangePassword.aspx")


ErrorHandler:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Search.aspx")

ErrorHandler:
    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Change.aspx")

ErrorHandler:
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("IncidentImpactedAreas.aspx")


ErrorHandler:
    End Sub


    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Worklog.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' The flag is removed and added again as "True" so that the target page sees a fresh request
    ''' to start a new record.
    ''' </summary>
    Private Sub CreateNewProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")

        Response.Redirect("Problem.aspx")

ErrorHandler:
    End Sub

    Private Sub CreateNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

ErrorHandler:
    End Sub

    Private Sub Problem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Problem.aspx")

ErrorHandler:
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("IncidentResolution.aspx")

ErrorHandler:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("IncidentConsole.aspx")

ErrorHandler:
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Incident.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Redirects to this same page, which arrives as a fresh request rather than a postback, so the
    ''' list and counts are reloaded.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Response.Redirect("Attachments.aspx")

ErrorHandler:
    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")

        Response.Redirect("Incident.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window through its web URL rather than
    ''' streaming it through this page. The handler sets no On Error.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        If Session("LoggedIn") Is Nothing Then     'they have been logged out....
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim URL As String
        Dim CurFile As String

        If IsNothing(AttachmentList.SelectedItem) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        CurFile = Session("AttachmentSelected")

        ' Builds "<AttachmentURL>/i<ID>/<name>". Value equals Text because each item was added
        ' from a plain string.
        URL = Session("AttachmentURL") & "/i" & Session("RecordLockIncidentID") & "/" & AttachmentList.SelectedItem.Value
        ' Escapes the URL for a single-quoted JavaScript string. Example: "O'Neil.doc" becomes
        ' "O\'Neil.doc", and every backslash is doubled.
        URL = Replace(Replace(URL, "\", "\\"), "'", "\'")
        ' These writes go out ahead of the page markup. When the page loads, the script opens the
        ' file in a new window.
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & URL & "')" & vbLf)
        Response.Write("</script>" & vbLf)

        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

    End Sub

    ''' <summary>
    ''' Streams the selected file to the browser as a download, writes an audit row if auditing is
    ''' on, then ends the request.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then     'they have been logged out....
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim URL As String
        ' Inside this method the local variable File hides System.IO.File, so File here is just
        ' the path string.
        Dim File As Object
        Dim FileName As String


        If IsNothing(AttachmentList.SelectedItem) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        ' Refuses any selected text that is not a bare file name, the same check as in
        ' DeleteYes_Click.
        If Path.GetFileName(AttachmentList.SelectedItem.Text) <> AttachmentList.SelectedItem.Text Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If

        URL = Session("AttachmentURL") & "/i" & Session("RecordLockIncidentID") & "/" & AttachmentList.SelectedItem.Text
        ' The disk path is joined with forward slashes, whereas AddAttachment_Click and
        ' DeleteYes_Click use backslashes.
        File = Session("AttachmentUNC") & "/i" & Session("RecordLockIncidentID") & "/" & AttachmentList.SelectedItem.Text

        ' Compares the last four characters, upper-cased. "page.html" gives "HTML" and is sent as
        ' text/plain; "page.htm" gives ".HTM" and is sent as octet-stream like any other file.
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        FileName = Path.GetFileName(URL)
        ' Clearing the headers removes the content type and disposition set just above, which is
        ' why both are set again below.
        Response.ClearHeaders()
        Response.ClearContent()

        Response.Clear()

        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        ' Sends the headers before the file body.
        Response.Flush()

        ' Writes the file's bytes into the response. The path comes from the session settings plus
        ' the checked name.
        Response.WriteFile(File)
        ' SuppressContent keeps the page's own markup from being added after the file bytes.
        Response.Flush() : Response.SuppressContent = True

        ' The audit row is written only after the file has been sent, and it records the disk path
        ' in BeforeValue.
        If Session("Auditing") = "Enabled" Then
            Dim AuditArgument(255)

            AuditArgument(0) = "ID = " & Session("RecordLockIncidentID")
            AuditArgument(1) = "AuditField = '" & "Incident Attachment" & "'"
            AuditArgument(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            AuditArgument(3) = "Action = 'Save Attachment to Disk'"
            AuditArgument(4) = "EAModule = 'Incident'"
            Dim dtNow As Date = Now()
            AuditArgument(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            AuditArgument(6) = "BeforeValue = '" & Replace(File, "'", "''") & "'"
            AuditArgument(7) = "AfterValue = '" & "" & "'"

            Dim Ret As Object
            Dim objAudit As Object
            objAudit = CreateObject("BizClass.NET")
            Ret = objAudit.EASave("Audit", "AuditID", AuditArgument, _
                        Session("LoginType"), Session("LoginID"), _
                            Session.SessionID)
            objAudit = Nothing
        End If
        ' Ends the request here so nothing else is sent after the download.
        Response.End()

' Normal completion ends at Response.End above. A caught error reaches this label and shows the
' "select an Attachment" message.
ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Return
        End If
    End Sub

    ''' <summary>
    ''' Sets each control's text from Application using the key "&lt;Language&gt; &lt;English
    ''' text&gt;". For Language "French" the search button reads the "French Search" entry.
    ''' Page_Load calls it only on the first non-English request, and view state keeps the texts
    ''' after that.
    ''' </summary>
    Sub Translate()
        Me.SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.Incident.Text = Application.Item(Session("Language") & " Incident")
        Me.ImpactedAreas.Text = Application.Item(Session("Language") & " Impacted Areas")
        Me.Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Me.Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Me.AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session("Language") & " Audit")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        Me.ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        Me.SaveToDisk.Text = Application.Item(Session("Language") & " Save To Disk")
        Me.DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        Me.AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        Me.DeleteYes.Text = Application.Item(Session("Language") & " Yes")
        Me.DeleteNo.Text = Application.Item(Session("Language") & " No")
        Me.Approvals.Text = Application.Item(Session("Language") & " Approvals")
        Me.Attributes.Text = Application.Item(Session("Language") & " Request Fields")
    End Sub

    ''' <summary>
    ''' Tooltips exist only in English; for other languages the controls have none.
    ''' </summary>
    Sub LoadToolTip()
        If Session("Language") = "English" Then

            Me.DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            Me.DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            Me.AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            Me.DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            Me.ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            Me.SearchButton.ToolTip = "Click here to search through Incidents"
            Me.Audit.ToolTip = "Click here to view the Audit log for this Incident"
            Me.Associations.ToolTip = "Click here to view the Associations for this Incident"

        End If
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, these three set no On Error handling before
    ''' redirecting.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Response.Redirect("IncidentAttributes.aspx")
    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click
        Response.Redirect("IncidentApprovals.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

End Class
