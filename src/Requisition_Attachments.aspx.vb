Option Strict Off
Imports ADODB
Imports System.IO
''' <summary>
''' Code-behind for the requisition attachments page. The requisition ID lives in
''' Session("RecordLockRequisitionID") and every file sits in its own folder,
''' Session("AttachmentUNC") &amp; "\Requisition" &amp; ID. Each file also gets a database record
''' made through the business service. The list box shows only bare file names, so every handler
''' that acts on a file rebuilds the full path from those session values and the list text.
''' </summary>
Public Class RequisitionAttachments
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
    ''' Runs on every request. It sets the caption and tooltips, and it fills AttachmentList only on
    ''' the first load. It then queries five related tables and writes record counts on the
    ''' navigation buttons, so those counts are recomputed on each postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        Dim vAttachmentID As Object

        ' When Session("Tracing") is the string "False", any run-time error jumps to Err_Handler
        ' at the end, which just ends the Sub and leaves later steps undone. With any other value,
        ' errors propagate normally. Every handler on this page repeats this pattern.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If
        ' Label text set in code is kept in ViewState. Without this reset, a MsgBox script placed
        ' here on an earlier postback would be emitted again on every later one.
        ErrorMessage.Text = ""

        Dim dsTemp As DataSet
        Dim RecordCount As Integer

        Dim TempVar
        Dim TempName As String
        Dim TempPos As Integer

        If Not IsNothing(Session("RecordLockRequisitionID")) Then
            ' Captions come from Application entries keyed by the language name, a space, and the
            ' English phrase, e.g. "French Attachments for Requisition". The requisition ID is
            ' appended when one is set.
            AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments for Requisition") & " " & Session("RecordLockRequisitionID")
        Else
            AttachmentLabel.Text = Application.Item(Session("Language") & " Requisition Attachments")
        End If

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of zero, or none at all, keeps the session's default culture; any
            ' other value switches date and number formatting to that culture.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If
        Dim oRS As New ADODB.Recordset
        Dim MyArray(,) As String


        DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
        DeleteNo.ToolTip = "Click here to not delete the current Attachment"
        AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
        DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
        ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
        SearchButton.ToolTip = "Click here to search through Requisitions"
        Associations.ToolTip = "Click here to view the Associations for this Requisition"

        If Not IsNothing(Session("RecordLockRequisitionID")) Then
            vAttachmentID = Session("RecordLockRequisitionID")
        End If

        ' An ID of -1 shows the license-expiry message and stops before any list or count is
        ' loaded. When no ID is set, vAttachmentID is Nothing, which late binding compares as 0,
        ' so this branch is skipped.
        If vAttachmentID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") _
            & " Your current server license has expired. Please contact BeldaLiaHelpDesk sales at 888-337-7720 or 905-729-3459, or visit our web site at http://www.BeldaLia.Biz ") _
            & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Translated captions are only set on the first load; postbacks keep them through
        ' ViewState. The count blocks below overwrite some of these captions on every request.
        If (Session("Language") <> "English") And (Page.IsPostBack = False) Then
            Call Translate()
        End If

        ' The list is filled only on the first load. On postbacks it comes back from ViewState,
        ' and each handler that changes attachments rebuilds it itself.
        If (Not (vAttachmentID Is Nothing)) And (Page.IsPostBack = False) Then

            AttachmentList.Items.Clear()


            Dim MyBizService
            ' The service object is late-bound (Option Strict Off), so its methods are resolved at
            ' run time; a wrong name or argument count only fails when the call is reached.
            MyBizService = CreateObject("BeldaLia.biz") '// call BizService class
            oRS = MyBizService.getAttachmentList(vAttachmentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If oRS.RecordCount = 0 Then
                oRS.Close()
                MyBizService = Nothing
            Else
                If Not oRS.EOF Then
                    oRS.MoveFirst()
                End If
                Do While Not oRS.EOF
                    TempName = CType(oRS.Fields("FileName").Value, String)
                    TempPos = 1
                    ' Strips the folder part: each pass cuts the name just after the first
                    ' backslash until InStr returns 0, at which point Mid(name, 1) returns the
                    ' name unchanged. Example: "\\srv\att\Requisition42\quote.pdf" shrinks pass by
                    ' pass to "quote.pdf".
                    Do While TempPos <> 0
                        TempPos = InStr(TempName, "\")
                        TempName = Mid(TempName, TempPos + 1)
                    Loop
                    ' Only the bare name is listed. Delete, download and show rebuild the full
                    ' path from it, so it has to match the stored file name exactly.
                    AttachmentList.Items.Add(TempName)
                    oRS.MoveNext()
                Loop
                oRS.Close()
                MyBizService = Nothing
            End If

        End If

        dsTemp = New DataSet
        Dim MyBizServ
        MyBizServ = CreateObject("BizClass.NET")
        ' Each of the five EAGet calls returns up to 999 rows of one table filtered to this
        ' requisition. Only the row count is used. A non-zero count turns the matching button bold
        ' dark blue and shows, e.g., "3 Worklogs", with the singular key used for exactly one row.
        ' With zero rows the button keeps its existing caption.
        dsTemp = MyBizServ.EAGet _
       ("RequisitionWorkLog", _
       "RequisitionID", _
       "RequisitionID = " & Session("RecordLockRequisitionID"), _
       999, _
       "RequisitionID Desc", _
       Session("LoginType"), Session("LoginID"), Session.SessionID)

        RecordCount = dsTemp.Tables(0).Rows.Count

        If dsTemp.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Drawing.Color.DarkBlue
            Worklogs.Font.Bold = True
            '// If we record record only, use the singular
            If dsTemp.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Worklog")
            Else
                Worklogs.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Worklogs")
            End If
        End If
        dsTemp.Dispose()
        MyBizServ = Nothing

        MyBizServ = CreateObject("BizClass.NET")
        dsTemp = MyBizServ.EAGet _
        ("Attachments", _
        "EAModuleID", _
        "EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID"), _
        999, _
        "EAModuleID Desc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsTemp.Tables(0).Rows.Count > 0 Then
            AttachmentsButton.ForeColor = Drawing.Color.DarkBlue
            AttachmentsButton.Font.Bold = True
            '// If we record record only, use the singular
            If dsTemp.Tables(0).Rows.Count = 1 Then
                AttachmentsButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachment")
            Else
                AttachmentsButton.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        dsTemp.Dispose()
        MyBizServ = Nothing

        MyBizServ = CreateObject("BizClass.NET")
        dsTemp = MyBizServ.EAGet _
        ("Approval", _
        "ApprovalID", _
        "EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID"), _
        999, _
        "ApprovalID Desc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsTemp.Tables(0).Rows.Count > 0 Then
            Resolution.ForeColor = Drawing.Color.DarkBlue
            Resolution.Font.Bold = True
            '// If we record record only, use the singular
            If dsTemp.Tables(0).Rows.Count = 1 Then
                Resolution.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Approval")
            Else
                Resolution.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        dsTemp.Dispose()
        MyBizServ = Nothing


        MyBizServ = CreateObject("BizClass.NET")
        ' Purchase orders are matched on their RequisitionID column rather than EAModuleID, and
        ' their count is shown on the ImpactedAreas button.
        dsTemp = MyBizServ.EAGet _
        ("PurchaseOrder", _
        "PurchaseOrderID", _
        "EAModule = 'Requisition' and RequisitionID = " & Session("RecordLockRequisitionID"), _
        999, _
        "PurchaseOrderID Desc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)
        If dsTemp.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            '// If we record record only, use the singular
            If dsTemp.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " P.O.")
            Else
                ImpactedAreas.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " P.O.'s")
            End If
        End If
        dsTemp.Dispose()
        MyBizServ = Nothing

        MyBizServ = CreateObject("BizClass.NET")
        ' Associations are counted in both directions: links where this requisition is the source
        ' and links where it is the associated record.
        dsTemp = MyBizServ.EAGet _
        ("Association", _
        "AssociationID", _
        "(EAModule = 'Requisition' and EAModuleID = " & Session("RecordLockRequisitionID") & ") or (AssociatedEAModule = 'Requisition' and AssociatedEAModuleID = " & Session("RecordLockRequisitionID") & ")", _
        999, _
        "AssociationID Desc", _
        Session("LoginType"), Session("LoginID"), Session.SessionID)

        If dsTemp.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Drawing.Color.DarkBlue
            Associations.Font.Bold = True
            '// If we record record only, use the singular
            If dsTemp.Tables(0).Rows.Count = 1 Then
                Associations.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Association")
            Else
                Associations.Text = CStr(dsTemp.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Associations")
            End If
        End If

        dsTemp.Dispose()
        MyBizServ = Nothing

' Normal completion also falls through to this label, so a swallowed error and a successful run
' end the same way.
Err_Handler:
    End Sub
    ''' <summary>
    ''' Replaces each control's caption with the Application entry for the session language plus the
    ''' English caption, e.g. "Spanish Logout" for the Logout button.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Incident.Text = Application.Item(Session("Language") & " Requisition")
        ImpactedAreas.Text = Application.Item(Session("Language") & " Purchase Orders")
        Worklogs.Text = Application.Item(Session("Language") & " Worklogs")
        Resolution.Text = Application.Item(Session("Language") & " Approvals")
        AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")

        AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application.Item(Session("Language") & " Yes")
        DeleteNo.Text = Application.Item(Session("Language") & " No")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        IncidentConsole.Text = Application.Item(Session("Language") & " Requisition Console")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Requisition")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub

    ''' <summary>
    ''' Upload path: check the login, requisition and chosen file; reduce the posted name to its
    ''' bare file name; reject blocked types and duplicate names; create the requisition folder if
    ''' needed and save the file. It then records the file through saveAttachment and reloads the
    ''' list from the service so it shows what was stored.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim uploadedFile
        Dim TempName As String
        Dim TempPos As Integer
        Dim SaveLocation As String

        Dim vAttachmentID
        Dim BizServTemp
        Dim NameOfFile As String
        Dim BizServ1

        Dim RS As ADODB.Recordset
        Dim myargs(), myarray(,) As Object
        Dim strReply As String

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        ' Response.Redirect with one argument ends the response, so nothing below runs once the
        ' login session has expired.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        vAttachmentID = Session("RecordLockRequisitionID")

        ' Attachments need a requisition ID because it names the storage folder and keys the
        ' database record.
        If vAttachmentID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") _
                                    & " You must be updating an Requisition to save an Attachment. Please save this Requisition first.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") _
                                    & " Please select a file to attach by clicking the Browse button.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        RS = New ADODB.Recordset
        '// Parse the name of the file from the name AND path of the file
        NameOfFile = FileInput.PostedFile.FileName
        ' The posted name can include the client's path with either separator. Turning "/" into
        ' "\" lets the loop below strip both, e.g. "C:/docs/quote.pdf" becomes "quote.pdf".
        TempName = Replace(NameOfFile, "/", "\")
        TempPos = 1
        Do While TempPos <> 0
            TempPos = InStr(TempName, "\")
            TempName = Mid(TempName, TempPos + 1)
        Loop

        ' The blocked-type check runs on the bare name, before anything is written to disk.
        If IsBlockedAttachment(TempName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SaveLocation = Server.MapPath(".")
        ' Example: AttachmentUNC "\\files\att", ID 42 and name "quote.pdf" give
        ' "\\files\att\Requisition42\quote.pdf".
        NameOfFile = Session("AttachmentUNC") & "\Requisition" & vAttachmentID & "\" & TempName

        ' Existing files are never overwritten. The delete filter matches records by this full
        ' path, so two records for the same name could not be told apart.
        If File.Exists(NameOfFile) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") _
                                   & " A file by this name is already attached to the Requisition. Delete the original before adding this new file of the same name.") _
                                   & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        '// Test for folder, create if doesn't exist
        If Not Directory.Exists(Session("AttachmentUNC") & "\Requisition" & vAttachmentID) Then
            Directory.CreateDirectory(Session("AttachmentUNC") & "\Requisition" & vAttachmentID)
        End If
        FileInput.PostedFile.SaveAs(NameOfFile)

        '// Save the file name to the database for future reference

        ReDim myargs(5)
        myargs(0) = "Requisition"
        myargs(1) = Session("RecordLockRequisitionID")
        myargs(2) = Replace(NameOfFile, "'", "''")
        ' With server time enabled, the timestamp comes from the service. GetServerTime falls back
        ' to the web server's clock only when its own error trap is active.
        If Session("ServerTime") = "Enabled" Then
            myargs(3) = GetServerTime()
        Else
            myargs(3) = Now()
        End If

        myargs(4) = FileInput.PostedFile.ContentLength

        BizServTemp = CreateObject("BeldaLia.biz") '// call BizService class
        strReply = BizServTemp.saveAttachment(myargs, Session("LoginType"), Session("LoginID"), Session.SessionID)
        BizServTemp = Nothing

        ' The list is rebuilt from the service rather than by adding TempName, so it reflects the
        ' stored records. If none come back, it is left empty.
        AttachmentList.Items.Clear()
        BizServ1 = CreateObject("BeldaLia.biz")
        RS = BizServ1.getAttachmentList(vAttachmentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If RS.RecordCount = 0 Then
            RS.Close()
            BizServ1 = Nothing
            Exit Sub
        End If

        RS.MoveFirst()

        Do While Not RS.EOF
            TempName = CType(RS.Fields("FileName").Value, String)
            TempPos = 1
            Do While TempPos <> 0
                TempPos = InStr(TempName, "\")
                TempName = Mid(TempName, TempPos + 1)
            Loop
            AttachmentList.Items.Add(TempName)
            RS.MoveNext()
        Loop
        RS.Close()
        BizServ1 = Nothing

Err_Handler:
    End Sub




    ''' <summary>
    ''' First step of a two-step delete. It needs a selected item, changes the button caption to
    ''' "Are you sure?" and enables Yes and No. Nothing is removed until DeleteYes_Click runs.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") _
                                    & " Please select an Attachment to delete.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")

        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

Err_Handler:
    End Sub
    ''' <summary>
    ''' Cancels the delete by restoring the Delete button's caption and enabling it again; no record
    ''' or file is touched.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True

Err_Handler:
    End Sub
    ''' <summary>
    ''' Removes the database record first, then the file on disk, then reloads the list from the
    ''' service and restores the Delete button. With no selection, SelectedItem is Nothing and the
    ''' first use of it raises the error handled at Err_Handler.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        Dim TempName As String
        Dim TempPos As Integer
        Dim EndPoint As Integer
        Dim Message

        Dim tempattach As String
        Dim vAttachmentID
        Dim BizServ
        Dim AttachmentsBS
        Dim strReply As String

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oRS As New Recordset

        vAttachmentID = Session("RecordLockRequisitionID")

        ' The record is found by rebuilding the stored full path. Example: ID 42, UNC
        ' "\\files\att" and selected "O'Brien.pdf" give Filename =
        ' '\\files\att\Requisition42\O''Brien.pdf', with the quote doubled only inside the SQL
        ' literal.
        tempattach = "EAModule = 'Requisition' And EAModuleID = " & Session("RecordLockRequisitionID") & " and Filename = '" & Session("AttachmentUNC") & "\Requisition" & Session("RecordLockRequisitionID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

        BizServ = CreateObject("BeldaLia.biz") '// call BizService class
        strReply = BizServ.EADelete("Attachments", tempattach, Session("LoginType"), Session("LoginID"), Session.SessionID)

        BizServ = Nothing

        '// Delete physical file
        File.Delete(Session("AttachmentUNC") & "\Requisition" & Session("RecordLockRequisitionID") & "\" & AttachmentList.SelectedItem.Text)

        AttachmentList.Items.Clear()

        AttachmentsBS = CreateObject("BeldaLia.biz")
        oRS = AttachmentsBS.getAttachmentList(vAttachmentID, "Requisition", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' The list may now be empty, so MoveFirst is only called when a row exists.
        If Not oRS.EOF Then
            oRS.MoveFirst()
        End If

        Do While Not oRS.EOF
            TempName = CType(oRS.Fields("FileName").Value, String)
            TempPos = 1
            Do While TempPos <> 0
                TempPos = InStr(TempName, "\")
                TempName = Mid(TempName, TempPos + 1)
            Loop
            AttachmentList.Items.Add(TempName)
            oRS.MoveNext()
        Loop
        oRS.Close()
        BizServ = Nothing

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True

Err_Handler:
        ' Err.Number is non-zero only when a trapped error jumped here. Every such error, whatever
        ' its cause, shows the "select an Attachment" message.
        If Err.Number <> (0) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") _
                                    & " Please select an Attachment to delete.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If

    End Sub
    ''' <summary>
    ''' Clears all session state, including the login, before returning to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

Err_Handler:
    End Sub
    ''' <summary>
    ''' Asks the service for its clock. Exit Function keeps a successful call from reaching the
    ''' fallback, which returns the local Now only when the error trap is active. When tracing, a
    ''' failure propagates to the caller instead.
    ''' </summary>
    Public Function GetServerTime() As DateTime
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Dim BizServTemp
        BizServTemp = CreateObject("BeldaLia.biz")
        GetServerTime = BizServTemp.GetServerTime()
        BizServTemp = Nothing
        Exit Function

Err_Handler:
        Return Now
    End Function
    ''' <summary>
    ''' The destination comes from Session("ConsolePage"), so each session can have its own console
    ''' page.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect(Session("ConsolePage"))

Err_Handler:
    End Sub
    ''' <summary>
    ''' This handler and the navigation handlers after it only redirect to fixed requisition pages.
    ''' The requisition ID stays in session for the target page to use.
    ''' </summary>
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionAssociations.aspx")

Err_Handler:
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("ChangeProfile.aspx")

Err_Handler:
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("ChangePassword.aspx")

Err_Handler:
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionSearch.aspx")

Err_Handler:
    End Sub
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionPurchaseOrders.aspx")

Err_Handler:
    End Sub
    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionWorklog.aspx")

Err_Handler:
    End Sub
    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionApprovals.aspx")

Err_Handler:
    End Sub
    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionConsole.aspx")

Err_Handler:
    End Sub
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Incident.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("Requisition.aspx")

Err_Handler:
    End Sub
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Response.Redirect("RequisitionAttachments.aspx")

Err_Handler:
    End Sub
    ''' <summary>
    ''' Before opening Requisition.aspx, this sets Session("StartNewRequisition") to the string
    ''' "True" as a fresh entry.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        Session.Remove("StartNewRequisition")
        Session.Add("StartNewRequisition", "True")
        Response.Redirect("Requisition.aspx")

Err_Handler:
    End Sub

    ''' <summary>
    ''' Streams the selected file as a download. Content-Disposition "attachment" makes the browser
    ''' save the file rather than navigate to it. The file is read from the UNC share, not the URL
    ''' path, and the path mixes "\" and "/", both of which Windows file APIs accept.
    ''' </summary>
    Protected Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        Dim NameOfFile As String
        Dim attachURLPath As String
        Dim Attachpath
        Dim FileName As String

        '// AUDITING

        Dim AuditVars()
        Dim Retval
        Dim strReply
        Dim AuditRS
        Dim AuditBS


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") _
                                    & " Please select an Attachment to display.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        attachURLPath = Session("AttachmentURL") & "/Requisition" & Session("RecordLockRequisitionID") & "/" & AttachmentList.SelectedItem.Text
        Attachpath = Session("AttachmentUNC") & "/Requisition" & Session("RecordLockRequisitionID") & "/" & AttachmentList.SelectedItem.Text

        ' Only names whose last four characters are "HTML", in any case, are sent as text/plain.
        ' "report.Html" matches, while "page.htm" ends in ".htm" and is sent as
        ' application/octet-stream.
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        FileName = Path.GetFileName(attachURLPath)
        ' Clearing wipes the headers and content type set just above. They are set again before
        ' the flush, and that second set is what the browser receives.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        If UCase(Right(AttachmentList.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        Response.Flush()
        Response.WriteFile(Attachpath)
        ' After the file bytes are flushed, SuppressContent stops the page's own markup from being
        ' appended to the download.
        Response.Flush() : Response.SuppressContent = True


        If Session("Auditing") = "Enabled" Then
            ' Audit columns are passed as "column = value" strings; the array has 256 slots and
            ' only slots 0–7 are filled. The date parts are not zero-padded, so a single-digit
            ' month, hour or minute is written as one digit.
            ReDim AuditVars(255)
            AuditVars(0) = "ID = " & Session("RecordLockRequisitionID")
            AuditVars(1) = "AuditField = 'Requisition Attachment'"
            ' The login ID is placed inside a quoted literal, so its single quotes are doubled.
            AuditVars(2) = "AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'"
            AuditVars(3) = "Action = 'Save Attachment to Disk'"
            AuditVars(4) = "EAModule = 'Requisition'"
            Dim dtNow As Date = Now
            AuditVars(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            ' The audit's BeforeValue records the share path that was streamed; for Show, it is
            ' the URL.
            AuditVars(6) = "BeforeValue = '" & Replace(CType(Attachpath, String), "'", "''") & "'"
            AuditVars(7) = "AfterValue = ''"

            AuditBS = CreateObject("BizClass.NET")
            strReply = AuditBS.EASave("Audit", _
                                        "AuditID", _
                                        AuditVars, _
                                        Session("LoginType"), Session("LoginID"), Session.SessionID)
            AuditBS = Nothing
        End If
        'IMPORTANT!!! END THE RESPONSE WITH THAT LINE
        Response.End()

Err_Handler:
        If Err.Number <> (0) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") _
                                    & " Please select an Attachment to Save to Disk.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub
    ''' <summary>
    ''' Opens the selected file in a new browser window through its web URL under
    ''' Session("AttachmentURL"), not through the share. The audit row is written before the script
    ''' is emitted. Items added by name have a Value equal to their Text, so Value gives the bare
    ''' file name.
    ''' </summary>
    Protected Sub ShowAttachment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowAttachment.Click

        Dim attachURLPath As String

        '// AUDITING

        Dim AuditVars()
        Dim Retval
        Dim strReply
        Dim AuditRS
        Dim AuditBS
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") _
                                    & " Please select an Attachment to display.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        attachURLPath = Session("AttachmentURL") & "/Requisition" & Session("RecordLockRequisitionID") & "/" & AttachmentList.SelectedItem.Value

        If Session("Auditing") = "Enabled" Then
            ReDim AuditVars(255)
            AuditVars(0) = "ID = " & Session("RecordLockRequisitionID")
            AuditVars(1) = "AuditField = 'Requisition Attachment'"
            AuditVars(2) = "AgentID = '" & Replace(CType(Session("LoginID"), String), "'", "''") & "'"
            AuditVars(3) = "Action = 'Show Attachment'"
            AuditVars(4) = "EAModule = 'Requisition'"
            Dim dtNow As Date = Now
            AuditVars(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            AuditVars(6) = "BeforeValue = '" & Replace(attachURLPath, "'", "''") & "'"
            AuditVars(7) = "AfterValue = ''"

            AuditBS = CreateObject("BizClass.NET")
            strReply = AuditBS.EASave("Audit", _
                                        "AuditID", _
                                        AuditVars, _
                                        Session("LoginType"), Session("LoginID"), Session.SessionID)
            AuditBS = Nothing
        End If

        ' Backslashes are escaped before quotes so that the backslash added for each quote is not
        ' doubled again. "O'Brien.pdf" becomes "O\'Brien.pdf"; in the reverse order it would
        ' become "O\\'Brien.pdf", which ends the JavaScript string early.
        attachURLPath = Replace(Replace(attachURLPath, "\", "\\"), "'", "\'")
        ' Response.Write runs before the page renders, so this script is placed ahead of the page
        ' markup, and the browser opens the window as soon as it parses it.
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & attachURLPath & "')" & vbLf)
        Response.Write("</script>" & vbLf)

Err_Handler:
        If Err.Number <> (0) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") _
                                    & " Please select an Attachment to display.") _
                                    & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub
End Class
