Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.IO
''' <summary>
''' Lets a logged-in user who is not a contact list, upload, open, download and delete the files
''' attached to the SLA whose ID is held in Session("RecordLockSLAID"). Files are stored under
''' Session("AttachmentUNC") &amp; "\SLA" &amp; ID, and each has a row kept through a late-bound
''' business-rule object made with CreateObject; its getAttachmentList, saveAttachment and EADelete
''' calls keep AttachmentList in step with those rows. Every handler that changes data rebuilds the
''' list box, trimming each stored full path to the text after its last backslash. Deleting takes
''' two postbacks: DeleteAttachment shows DeleteYes and DeleteNo, and one of them finishes or
''' cancels. When Session("Tracing") is "False", each handler jumps to its own error label;
''' otherwise errors propagate.
''' </summary>
Public Class SLAAttachments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents AttachmentList As System.Web.UI.WebControls.ListBox
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Knowledgebase As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents Button3 As System.Web.UI.WebControls.Button
    Protected WithEvents Button9 As System.Web.UI.WebControls.Button
    Protected WithEvents SLAButton As System.Web.UI.WebControls.Button
    Protected WithEvents SLAConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Declared as Object so it can stay Nothing when the session has no SLA ID, and can also
        ' hold the -1 value tested below.
        Dim objRecordLockSLAID As Object

        ' Error trapping is turned on only when tracing is off, so a traced run shows the real
        ' exception instead of failing silently.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_PageLoad
        End If
        ' Contact logins may not use this page, so they are sent to their console page before any
        ' attachment work runs.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' A nonzero LCID kept in the session sets the culture used for dates and numbers in this
        ' request; zero or a missing value leaves the default.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        Dim objBizRule As Object
        Dim objSLARecordset As New ADODB.Recordset

        ' Tooltips and translated captions are set only on the first request, because ASP.NET view
        ' state carries control properties changed after Init across later postbacks.
        If Page.IsPostBack = False Then
            LoadToolTips()
        End If

        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        If Not IsNothing(Session("RecordLockSLAID")) Then
            objRecordLockSLAID = Session("RecordLockSLAID")
        End If

        ' Captions are looked up in Application by the key "<Language> <English text>", and the
        ' SLA ID is appended to the heading.
        AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments for SLA") & " " & Session("RecordLockSLAID")

        ' A value of -1 in the SLA ID slot stands for an expired licence: the message box is
        ' emitted and the list is not loaded.
        If objRecordLockSLAID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Your current server license has expired. Please contact BeldaLia Businesss Solutions ast 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The list is filled only on the first request; on postbacks its items come back from view
        ' state, and the handlers below rebuild it after each change.
        If Not objRecordLockSLAID Is Nothing And Page.IsPostBack = False Then

            AttachmentList.Items.Clear()

            objBizRule = CreateObject("BeldaLia.biz")
            objSLARecordset = objBizRule.getAttachmentList(objRecordLockSLAID, "SLA", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' An empty recordset is closed at once, leaving the cleared list empty.
            If objSLARecordset.RecordCount = 0 Then
                objSLARecordset.Close()
                objBizRule = Nothing
            Else
                Dim Count As Integer
                Dim AttachmentListElement As String

                If objSLARecordset.EOF = False Then
                    objSLARecordset.MoveFirst()
                End If

                While objSLARecordset.EOF = False
                    AttachmentListElement = CStr(objSLARecordset("FileName").Value)
                    ' Strips the directory part. For "C:\a\b.txt", InStr gives 3 and leaves
                    ' "a\b.txt", then 2 leaves "b.txt", then 0, and Mid(s, 1) returns the name
                    ' unchanged, ending the loop.
                    Count = 1
                    While Count <> 0
                        Count = InStr(AttachmentListElement, "\")
                        AttachmentListElement = Mid(AttachmentListElement, Count + 1)
                    End While
                    AttachmentList.Items.Add(AttachmentListElement)
                    objSLARecordset.MoveNext()
                End While

                objSLARecordset.Close()
                objBizRule = Nothing
            End If

        End If

' Reached both by the error jump and by normal flow; errors here are dropped with no message.
Err_PageLoad:
    End Sub

    ''' <summary>
    ''' Sets each caption from the Application table using the session language as the key prefix.
    ''' It is called only for non-English sessions on the first request, so the markup's English
    ''' captions stand otherwise.
    ''' </summary>
    Private Sub Translate()

        SLAButton.Text = Application.Item(Session("Language") & " Service Level Agreements")
        Button9.Text = Application.Item(Session("Language") & " SLA Associations")
        Button3.Text = Application.Item(Session("Language") & " SLA Attachments")

        AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteNo.Text = Application.Item(Session("Language") & " No")
        DeleteYes.Text = Application.Item(Session("Language") & " Yes")

        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SLAConsole.Text = Application.Item(Session("Language") & " Service Level Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        LinkButton3.Text = Application.Item(Session("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session("Language") & " Logout")

        SaveToDisk.Text = Application.Item(Session("Language") & " Save To Disk")
    End Sub

    ''' <summary>
    ''' Tooltips are assigned only for English; other languages get none from this method.
    ''' </summary>
    Private Sub LoadToolTips()

        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
        End If

    End Sub

    ''' <summary>
    ''' Validates the chosen file, saves it into the SLA's folder, records it through saveAttachment
    ''' and then rebuilds the list. Any trapped error lands on Err_Add, which shows one generic
    ''' failure message.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim ReturnValue As String
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Add
        End If
        ' A missing LoggedIn value means the session has expired, so the user is redirected to the
        ' login page with a timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Count As Integer
        Dim FileToBeSaved As String
        Dim TempFileName As String
        Dim UNCPath As String
        Dim objBizRule As Object
        Dim objRecordLockSLAID As Object
        Dim objSLARecordset As ADODB.Recordset
        Dim Parameters(5) As Object

        ' Attachments need an SLA ID to build both the folder name and the database row.
        objRecordLockSLAID = Session("RecordLockSLAID")
        If objRecordLockSLAID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You must be updating an SLA to save an Attachment. Please save this SLA first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An empty posted file name means nothing was chosen with the Browse control.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        objSLARecordset = New Recordset

        FileToBeSaved = FileInput.PostedFile.FileName

        TempFileName = FileToBeSaved

        ' Browsers that send the full client path, such as "C:\docs\x.pdf", are cut down to
        ' "x.pdf" by the same last-backslash loop used for the list.
        Count = 1
        While (Count <> 0)
            Count = InStr(TempFileName, "\")
            TempFileName = Mid(TempFileName, Count + 1)
        End While

        ' IsBlockedAttachment is given the bare file name; when it returns True, the upload stops
        ' before anything is written.
        If IsBlockedAttachment(TempFileName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        UNCPath = Server.MapPath(".")

        ' The stored path is built from the bare name, so any client directory never reaches the
        ' server path.
        FileToBeSaved = Session("AttachmentUNC") & "\SLA" & objRecordLockSLAID & "\" & TempFileName

        ' The bare name has no backslashes, but it can still be ".." or hold "/". For "..", the
        ' path resolves to the attachment root itself, fails the folder test, and the upload is
        ' refused.
        If Not IsInsideFolder(Session("AttachmentUNC") & "\SLA" & objRecordLockSLAID, FileToBeSaved) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Existing files are never overwritten; the user must delete the old attachment before
        ' adding one with the same name.
        If System.IO.File.Exists(FileToBeSaved) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " A file by this name is already attached to the SLA. Please delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The SLA's folder is created the first time an attachment is added to it.
        If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\SLA" & objRecordLockSLAID) Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\SLA" & objRecordLockSLAID)
        End If

        ' The file is written to disk before its row is saved, so a later error jumps to Err_Add
        ' with the file already on disk.
        FileInput.PostedFile.SaveAs(FileToBeSaved)

        ' saveAttachment reads its values by position: module name, SLA ID, full path with single
        ' quotes doubled as a SQL literal needs, timestamp, then size. Slot 5 is left empty.
        Parameters(0) = "SLA"
        Parameters(1) = Session("RecordLockSLAID")
        Parameters(2) = Replace(FileToBeSaved, "'", "''")

        ' With ServerTime "Enabled", the business layer's clock is used; otherwise this web
        ' server's local time is used.
        If Session("ServerTime") = "Enabled" Then
            Parameters(3) = GetServerTime()
        Else
            Parameters(3) = Now
        End If

        ' ContentLength is the uploaded size in bytes.
        Parameters(4) = FileInput.PostedFile.ContentLength

        objBizRule = CreateObject("BeldaLia.biz")
        ReturnValue = objBizRule.saveAttachment(Parameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizRule = Nothing

        ' The list is emptied and reloaded from the stored rows so it shows the new attachment.
        AttachmentList.Items.Clear()

        objBizRule = CreateObject("BeldaLia.biz")
        objSLARecordset = objBizRule.getAttachmentList(objRecordLockSLAID, "SLA", Session("LoginType"), Session("LoginID"), Session.SessionID)

        If objSLARecordset.RecordCount = 0 Then
            objSLARecordset.Close()
            objBizRule = Nothing
        Else
            Dim AttachmentListElement As String

            ' MoveFirst is safe without an EOF check here, because this branch runs only when
            ' RecordCount is nonzero.
            objSLARecordset.MoveFirst()

            While objSLARecordset.EOF = False
                AttachmentListElement = CStr(objSLARecordset("FileName").Value)
                Count = 1
                While Count <> 0
                    Count = InStr(AttachmentListElement, "\")
                    AttachmentListElement = Mid(AttachmentListElement, Count + 1)
                End While
                AttachmentList.Items.Add(AttachmentListElement)
                objSLARecordset.MoveNext()
            End While

            objSLARecordset.Close()
            objBizRule = Nothing
        End If

' Reached after success as well; Err.Number is nonzero only when a trapped error jumped here.
Err_Add:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The Attachment could not be saved. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window by emitting a script that points at
    ''' its web URL under Session("AttachmentURL").
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        Dim sFileName As String

        If Session("Tracing") = "False" Then
            On Error GoTo Err_ShowAttachment
        End If
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' With no selection, SelectedItem is Nothing; the resulting error, when trapped, shows the
        ' "select an Attachment" message.
        sFileName = Session("AttachmentURL") & "/SLA" & Session("RecordLockSLAID") & "/" & AttachmentList.SelectedItem.Text
        ' Escapes the URL for a single-quoted JavaScript string. Backslashes are doubled first so
        ' the backslash added before each quote is not doubled again, e.g. "O'Brien.doc" becomes
        ' "O\'Brien.doc".
        sFileName = Replace(Replace(sFileName, "\", "\\"), "'", "\'")

        ' Response.Write places the script ahead of the page markup, so the browser opens the
        ' window as the response loads.
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & sFileName & "')" & vbLf)
        Response.Write("</script>" & vbLf)

Err_ShowAttachment:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' First step of deleting: it only asks for confirmation, turning the delete button into an
    ''' "Are you sure?" prompt and showing Yes and No.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_DeleteAttachment
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The disabled button and visible Yes/No buttons persist through view state until
        ' DeleteYes or DeleteNo restores them.
        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Visible = True
        DeleteNo.Visible = True

Err_DeleteAttachment:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Cancels the confirmation. It always uses Resume Next, whatever the tracing setting, so the
    ''' buttons are restored even if a step fails.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        On Error Resume Next
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False

    End Sub

    ''' <summary>
    ''' Second step of deleting: checks the selected name, removes its row through EADelete, deletes
    ''' the file, rebuilds the list and restores the delete buttons.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        Dim ReturnValue As String
        Dim SQLStuff As String
        Dim FileName As String
        Dim Count As Integer
        Dim objRecordLockSLAID As Object
        Dim RecordsetStream As New ADODB.Recordset
        Dim objBizRule As Object

        If Session("Tracing") = "False" Then
            On Error GoTo Err_DeleteYes
        End If

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        objRecordLockSLAID = Session("RecordLockSLAID")

        ' Applies the same folder test as adding, so a listed name that resolves outside this
        ' SLA's folder is refused. With no selection, the error path shows the same prompt.
        If Not IsInsideFolder(Session("AttachmentUNC") & "\SLA" & Session("RecordLockSLAID"), Session("AttachmentUNC") & "\SLA" & Session("RecordLockSLAID") & "\" & AttachmentList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The filter matches the module and the full stored path; only the file name has its
        ' quotes doubled.
        SQLStuff = "EAModule = 'SLA' And Filename = '" & Session("AttachmentUNC") & "\SLA" & Session("RecordLockSLAID") & "\" & _
            Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

        objBizRule = CreateObject("BeldaLia.biz")
        ' The row is removed before the file. System.IO.File.Delete does not throw when the file
        ' is already gone, so a missing file still ends in a refreshed list.
        ReturnValue = objBizRule.EADelete("Attachments", SQLStuff, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizRule = Nothing

        System.IO.File.Delete(Session("AttachmentUNC") & "\SLA" & Session("RecordLockSLAID") & "\" & AttachmentList.SelectedItem.Text)

        AttachmentList.Items.Clear()

        objBizRule = CreateObject("BeldaLia.biz")
        RecordsetStream = objBizRule.getAttachmentList(objRecordLockSLAID, "SLA", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Unlike the other refresh loops, this one tests EOF rather than RecordCount, so an empty
        ' result simply skips the loop.
        If RecordsetStream.EOF = False Then
            RecordsetStream.MoveFirst()
        End If

        While RecordsetStream.EOF = False

            FileName = CStr(RecordsetStream("FileName").Value)
            Count = 1
            While Count <> 0
                Count = InStr(FileName, "\")
                FileName = Mid(FileName, Count + 1)
            End While
            AttachmentList.Items.Add(FileName)
            RecordsetStream.MoveNext()

        End While

        RecordsetStream.Close()
        objBizRule = Nothing

        ' Puts the delete controls back in their normal state after a successful delete.
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Visible = False
        DeleteNo.Visible = False

Err_DeleteYes:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Logs out: deletes every RecordLock row whose LockOwner is this login, marks the agent
    ''' "Logged Out", ends the session and returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        Dim LoginID As String

        Dim ReturnValue As Object
        Dim SQLStuff As String
        Dim objBizRule As Object

        ' With tracing off, each step is still tried even if an earlier one fails, so the session
        ' is abandoned regardless.
        If Session("Tracing") = "False" Then
            On Error Resume Next
        End If

        SQLStuff = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        objBizRule = CreateObject("BeldaLia.biz")
        ReturnValue = objBizRule.EADelete("RecordLock", SQLStuff, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizRule = Nothing

        LoginID = Replace(Session("LoginID"), "'", "''")

        objBizRule = CreateObject("BeldaLia.biz")
        ReturnValue = objBizRule.SaveAgentStatus(LoginID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizRule = Nothing

        Session.Abandon()

        Response.Redirect("Login.aspx")

Err_Logout:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns the business layer's time. If an error is trapped while tracing is off, it falls
    ''' back to this web server's Now.
    ''' </summary>
    Public Function GetServerTime() As System.DateTime

        Dim ReturnValue As System.DateTime
        Dim objBizRule As Object

        If Session("Tracing") = "False" Then
            On Error GoTo Err_GetServerTime
        End If

        objBizRule = CreateObject("BeldaLia.biz")
        ReturnValue = objBizRule.GetServerTime()
        objBizRule = Nothing

        GetServerTime = ReturnValue
        Exit Function

Err_GetServerTime:
        Return Now
    End Function

    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click

        Response.Redirect("Contact.aspx")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("SLAAssociations.aspx")

    End Sub

    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    ''' <summary>
    ''' Sets the StartNewIncident flag to "True" before going to Incident.aspx.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    ''' <summary>
    ''' The Priority 1 and open-incident flags are kept exclusive: setting one removes the other,
    ''' and the saved search grid page is cleared so the search starts fresh.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_LinkButton1
        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")

Err_LinkButton1:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Mirror of LinkButton1_Click, setting the open-incident flag instead of the Priority 1 one.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_LinkButton2
        End If
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("Priority1Redirect")
        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")

Err_LinkButton2:
        Exit Sub
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        Response.Redirect("ChangePassword.aspx")

    End Sub

    ''' <summary>
    ''' Copies the current incident's product, version, platform and database into the four
    ''' knowledge-base tier keys. Each key is removed first, so a missing source leaves that tier
    ''' absent rather than stale.
    ''' </summary>
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click

        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("IncidentProduct")) Then
            Session.Add("KBSearchTier1", Session("IncidentProduct"))
        End If
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("IncidentVersion")) Then
            Session.Add("KBSearchTier2", Session("IncidentVersion"))
        End If
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("IncidentPlatform")) Then
            Session.Add("KBSearchTier3", Session("IncidentPlatform"))
        End If
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("IncidentDatabase")) Then
            Session.Add("KBSearchTier4", Session("IncidentDatabase"))
        End If

        Session.Remove("KBIncidentSearch")
        Session.Add("KBIncidentSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    ''' <summary>
    ''' Sends the selected attachment as a download by streaming the file from disk in place of the
    ''' page.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        Dim AttachmentURL As String
        Dim AttachmentUNC As Object
        Dim FileName As String

        If Session("Tracing") = "False" Then
            On Error GoTo Err_SaveToDisk
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' These paths use "/" separators; Path.GetFullPath turns them into the platform separator,
        ' so the folder test below still works on Windows.
        AttachmentURL = Session("AttachmentURL") & "/SLA" & Session("RecordLockSLAID") & "/" & AttachmentList.SelectedItem.Text
        AttachmentUNC = Session("AttachmentUNC") & "/SLA" & Session("RecordLockSLAID") & "/" & AttachmentList.SelectedItem.Text

        If Not IsInsideFolder(Session("AttachmentUNC") & "/SLA" & Session("RecordLockSLAID"), AttachmentUNC) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        FileName = System.IO.Path.GetFileName(AttachmentURL)

        ' Clears any buffered headers and page output so the response holds only the download
        ' headers and the file bytes.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        Response.Flush()
        ' Streams the file's bytes from its disk path into the response.
        Response.WriteFile(AttachmentUNC)
        Response.Flush()
        ' SuppressContent and End stop the rest of the page from being rendered after the file.
        Response.SuppressContent = True
        Response.End()

Err_SaveToDisk:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Tests whether filePath lies within folder after both are made absolute by GetFullPath, which
    ''' resolves "." and ".." segments. Exactly one separator is appended to the base so the prefix
    ''' must match a whole folder name: "X\SLA1\" does not prefix "X\SLA12\a.txt", so that file
    ''' returns False. The comparison ignores case, as Windows paths do.
    ''' </summary>
    Private Function IsInsideFolder(ByVal folder As String, ByVal filePath As String) As Boolean
        Dim baseFull As String = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Return System.IO.Path.GetFullPath(filePath).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub SLAButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLAButton.Click
        Response.Redirect("SLA.aspx")
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Response.Redirect("SLAAssociations.aspx")
    End Sub
    Private Sub SLAConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SLAConsole.Click

        Response.Redirect("SLAConsole.aspx")

    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub
End Class
