''' <summary>
''' Web page that lists, uploads, downloads, opens and deletes the files attached to the Problem
''' whose id is held in Session("RecordLockProblemID"). Files are stored under
''' Session("AttachmentUNC") in one folder per problem, named Problem followed by the id. Their
''' records are read and written through a late-bound business COM object made with CreateObject,
''' and its getAttachmentList recordset refills AttachmentList with bare file names after each load,
''' add and delete. Each handler that reads, writes or deletes a file on disk first checks the built
''' path with EnsureInFolder. Deletion takes two postbacks: DeleteAttachment enables DeleteYes and
''' DeleteNo, and either of them restores the buttons, while messages for the user are VBScript
''' MsgBox blocks placed in the ErrorMessage label.
''' </summary>
Public Class ProblemAttachments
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
    ''' Runs on every request. It rejects contact logins, sets the heading and locale, and stops
    ''' with a message when no problem is locked or the lock value is -1. Only on the first request
    ''' does it fill AttachmentList, set tooltips and translate the captions.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ProblemAttachmentsRS As ADODB.Recordset
        Dim iReturn As Object
        Dim RecordLock As Object
        Dim sFileName As String
        Dim iFound As Integer

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Contact logins may not use this page and are sent to their own console page.
        ' Response.Redirect ends the request here.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""
        If IsNothing(Session("RecordLockProblemID")) = False Then
            ' The heading is a translated phrase followed by the locked problem id, for example
            ' "Attachments for Problem 42".
            AttachmentLabel.Text = Application("Item")(Session("Language") & " Attachments for Problem") & " " & Session("RecordLockProblemID")
        Else
            AttachmentLabel.Text = Application("Item")(Session("Language") & " Problem Attachments")
        End If

        If IsNothing(Session("LCID")) = False Then
            ' An LCID of 0 is treated as unset and leaves the session culture alone. Any other
            ' value changes how dates and numbers are formatted for this session.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ProblemAttachmentsRS = New ADODB.Recordset

        If Me.Page.IsPostBack = False Then
            LoadToolTip()
        End If

        If IsNothing(Session("RecordLockProblemID")) = False Then
            RecordLock = Session("RecordLockProblemID")
        End If

        ' RecordLock is only assigned when the session key exists, so Nothing here means no
        ' problem is being edited.
        If RecordLock Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " You are not currently updating a Problem.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' A lock value of -1 is reported as an expired server license, and the page shows no
        ' attachments.
        If RecordLock = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The list is loaded only on the first request. Postbacks keep the items already in the
        ' control, and each add or delete handler rebuilds them itself.
        If Not RecordLock Is Nothing And Not Me.Page.IsPostBack Then

            AttachmentList.Items.Clear()

            iReturn = CreateObject("EasyAccess.biz")
            ProblemAttachmentsRS = iReturn.getAttachmentList(RecordLock, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty recordset is closed at once and the list stays empty.
            If ProblemAttachmentsRS.RecordCount = 0 Then
                ProblemAttachmentsRS.Close()
                iReturn = Nothing
            Else
                If Not ProblemAttachmentsRS.EOF Then ProblemAttachmentsRS.MoveFirst()

                Do While Not ProblemAttachmentsRS.EOF

                    sFileName = ProblemAttachmentsRS.Fields("FileName").Value

                    ' iFound is seeded with 1 so the loop body runs at least once.
                    iFound = 1

                    Do While iFound
                        ' Each pass cuts the name after its first backslash until InStr returns 0.
                        ' Then Mid(s, 1) returns the whole string and the loop ends. For example,
                        ' "\\srv\att\Problem42\a.txt" becomes "srv\att\Problem42\a.txt", and after
                        ' further passes it becomes "a.txt". Only backslashes are treated as
                        ' separators.
                        iFound = InStr(sFileName, "\")
                        sFileName = Mid(sFileName, iFound + 1)
                    Loop

                    AttachmentList.Items.Add(sFileName)

                    ProblemAttachmentsRS.MoveNext()
                Loop

                ProblemAttachmentsRS.Close()
                iReturn = Nothing

            End If
        End If

        ' Captions in the markup are English, so translation runs only for other languages and
        ' only on the first request.
        If Session("Language") <> "English" And Not Me.Page.IsPostBack Then Translate()

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Tooltips are set only for English. For other languages the tooltips keep whatever the markup
    ''' gives them.
    ''' </summary>
    Private Sub LoadToolTip()

        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            SearchButton.ToolTip = "Click here to search through Problems"
            Finances.ToolTip = "Click here to view the Finances for this Problem"
            Audit.ToolTip = "Click here to view the Audit log for this Problem"
            Associations.ToolTip = "Click here to view the Associations for this Problem"
        End If

    End Sub

    ''' <summary>
    ''' Each caption is looked up in the Application("Item") table under the language name, a space
    ''' and the English phrase. For example, with Session("Language") = "French" the first key is
    ''' "French Search".
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        Problem.Text = Application("Item")(Session("Language") & " Problem")
        ImpactedAreas.Text = Application("Item")(Session("Language") & " Impacted Areas")
        Worklogs.Text = Application("Item")(Session("Language") & " Worklogs")
        Resolution.Text = Application("Item")(Session("Language") & " Resolution")
        Finances.Text = Application("Item")(Session("Language") & " Finances")
        Attachments.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Audit.Text = Application("Item")(Session("Language") & " Audit")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        IncidentConsole.Text = Application("Item")(Session("Language") & " Incident Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        CreateNewProblem.Text = Application("Item")(Session("Language") & " Start New Problem")
        Logout.Text = Application("Item")(Session("Language") & " Logout")

        ShowAttachment.Text = Application("Item")(Session("Language") & " Show Attachment")
        SaveToDisk.Text = Application("Item")(Session("Language") & " Save To Disk")
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        AddAttachment.Text = Application("Item")(Session("Language") & " Add Attachment")
        DeleteYes.Text = Application("Item")(Session("Language") & " Yes")
        DeleteNo.Text = Application("Item")(Session("Language") & " No")

    End Sub

    ''' <summary>
    ''' Uploads the chosen file into the problem's folder, records it through the business object
    ''' and then reloads the list. An existing file of the same name is never overwritten.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim Fn As String
        Dim AttachmentRS As ADODB.Recordset
        Dim iReturn, iReturn2, RecordLock As Object

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Redirect raises ThreadAbortException to end the request. The PageError block ignores
        ' that exception so it is not shown as an error.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        RecordLock = Session("RecordLockProblemID")

        If RecordLock Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " You are not currently updating a Problem.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An empty posted file name means the user did not pick a file.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        AttachmentRS = New ADODB.Recordset

        ' Get file name on client's file system
        Dim sFileName, sClientPath As String
        sFileName = FileInput.PostedFile.FileName

        Dim iFound As Integer

        ' The posted name may carry the client's folders. The loop leaves only the last segment,
        ' so "C:\docs\plan.pdf" is stored as "plan.pdf".
        Fn = sFileName

        iFound = 1

        Do While iFound
            iFound = InStr(Fn, "\")
            Fn = Mid(Fn, iFound + 1)
        Loop

        ' The check runs on the bare name, before any path is built or any file is written.
        If IsBlockedAttachment(Fn) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        sClientPath = Server.MapPath(".")

        ' Attempt to save to server

        sFileName = Session("AttachmentUNC") & "\Problem" & RecordLock & "\" & Fn
        ' A name that resolves outside the problem folder throws here. That stops the upload
        ' before the existence check or SaveAs, and a trapped error shows its message through
        ' PageError.
        EnsureInFolder(Session("AttachmentUNC") & "\Problem" & RecordLock, sFileName)

        ' check if the file name has already been used for this session (or audit log)
        If System.IO.File.Exists(sFileName) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " A file by this name is already attached to the Incident. Please delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The per-problem folder is created on first use, for example AttachmentUNC\Problem42 for
        ' problem 42.
        If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\Problem" & RecordLock) Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Problem" & RecordLock)
        End If

        ' The file is written to disk before the record is saved. A failure in saveAttachment
        ' therefore leaves the file on disk with no record.
        FileInput.PostedFile.SaveAs(sFileName)

        'there has to be an element 0 in order for the script func to accept the array
        Dim attachmentParameters(5) As Object
        Dim sReturn As String

        ' The array is declared with upper bound 5, so it has six slots. Index 5 is left as
        ' Nothing.
        attachmentParameters(0) = "Problem"
        attachmentParameters(1) = Session("RecordLockProblemID")
        ' The full server path is stored, with apostrophes doubled. This is the same form
        ' DeleteYes uses when it matches the Filename column inside a quoted filter.
        attachmentParameters(2) = Replace(sFileName, "'", "''")
        ' The timestamp comes from the business object's clock when ServerTime is "Enabled", and
        ' from this web server's clock otherwise.
        If Session("ServerTime") = "Enabled" Then
            attachmentParameters(3) = GetServerTime()
        Else
            attachmentParameters(3) = Now
        End If
        ' ContentLength is the uploaded size in bytes.
        attachmentParameters(4) = FileInput.PostedFile.ContentLength

        iReturn = CreateObject("EasyAccess.biz")
        sReturn = iReturn.saveAttachment(attachmentParameters, Session("LoginType"), Session("LoginID"), Session.SessionID)
        iReturn = Nothing

        Dim fieldName As String

        'show the user the list of attachments
        AttachmentList.Items.Clear()
        iReturn2 = CreateObject("EasyAccess.biz")
        AttachmentRS = iReturn2.getAttachmentList(RecordLock, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The list is reloaded from the business object, so it shows what was actually recorded
        ' and not just the file just added.
        If AttachmentRS.RecordCount = 0 Then
            AttachmentRS.Close()
            iReturn2 = Nothing
        Else
            AttachmentRS.MoveFirst()

            Do While Not AttachmentRS.EOF

                fieldName = AttachmentRS.Fields("FileName").Value
                iFound = 1

                Do While iFound
                    iFound = InStr(fieldName, "\")
                    fieldName = Mid(fieldName, iFound + 1)
                Loop

                AttachmentList.Items.Add(fieldName)

                AttachmentRS.MoveNext()
            Loop

            AttachmentRS.Close()
            iReturn2 = Nothing

        End If

        Exit Sub

PageError:
        ' Quotes in the error text are doubled and line breaks become spaces so the text fits in
        ' one VBScript string literal. The abort raised by a redirect is excluded.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' First step of deletion. It needs a selected item, then disables itself, relabels itself as a
    ''' question and enables the Yes and No buttons.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        Else
            DeleteAttachment.Text = Application("Item")(Session("Language") & " Are you sure?")
            DeleteAttachment.Enabled = False
            DeleteYes.Enabled = True
            DeleteNo.Enabled = True
        End If

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Cancels the pending deletion by restoring the Delete button's caption and enabled state and
    ''' disabling Yes and No.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        Exit Sub

PageError:

    End Sub

    ''' <summary>
    ''' Deletes the selected attachment's record, then its file, then reloads the list. Whether it
    ''' succeeds or fails, control ends in the PageError block, which resets the buttons.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        Dim iFound As Integer
        Dim fieldName, strdeletefile, strReturn2 As String

        Dim bizObject As Object
        Dim RecordLock As Object
        Dim RS As ADODB.Recordset

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        RS = New ADODB.Recordset

        RecordLock = Session("RecordLockProblemID")
        ' A selected name that resolves outside the problem folder throws here, before the record
        ' or the file is touched. With no selection, SelectedItem is Nothing and the access also
        ' fails.
        EnsureInFolder(Session("AttachmentUNC") & "\Problem" & Session("RecordLockProblemID"), Session("AttachmentUNC") & "\Problem" & Session("RecordLockProblemID") & "\" & AttachmentList.SelectedItem.Text)
        ' Filter for the record to delete. For example, with RecordLock 42, AttachmentUNC
        ' "\\srv\att" and the item "o'brien.doc", it becomes "EAModule = 'Problem' And EAModuleID
        ' = 42 and Filename = '\\srv\att\Problem42\o''brien.doc'".
        strdeletefile = "EAModule = 'Problem' And EAModuleID = " & RecordLock & " and Filename = '" & Session("AttachmentUNC") & "\Problem" & Session("RecordLockProblemID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

        'Instruct EasyAccess server to delete attachment
        bizObject = CreateObject("EasyAccess.biz")
        ' The record is removed before the file. If the file delete fails, the record is already
        ' gone.
        strReturn2 = bizObject.EADelete("Attachments", strdeletefile, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        'delete the file from the server

        System.IO.File.Delete(Session("AttachmentUNC") & "\Problem" & Session("RecordLockProblemID") & "\" & AttachmentList.SelectedItem.Text)

        'show the user the updated list of attachments'
        AttachmentList.Items.Clear()
        bizObject = CreateObject("EasyAccess.biz")
        RS = bizObject.getAttachmentList(RecordLock, "Problem", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' RecordCount is not checked here. An empty recordset is already at EOF, so the loop
        ' simply does not run.
        If Not RS.EOF Then RS.MoveFirst()

        Do While Not RS.EOF
            fieldName = RS.Fields("FileName").Value

            iFound = 1

            Do While iFound
                iFound = InStr(fieldName, "\")
                fieldName = Mid(fieldName, iFound + 1)
            Loop

            AttachmentList.Items.Add(fieldName)

            RS.MoveNext()
        Loop

        RS.Close()
        bizObject = Nothing

' Success also falls through into this block, so the confirmation buttons are reset in every case.
PageError:
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        'trap errors if there is an attempt to delete one that doesn't exist.
        If Err.Number Then
            ' Err.Number is non-zero only when an error was trapped. The most common cause is that
            ' no item was selected.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If


    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' The session is abandoned before the redirect, so the login page starts a fresh session.
        Session.Abandon()
        Response.Redirect("Login.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Returns the business object's clock. If a trapped error occurs, it returns the local Now
    ''' instead.
    ''' </summary>
    Function GetServerTime() As Date

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Dim bizObject As Object
        bizObject = CreateObject("EasyAccess.biz")
        Dim TimeNow As Date = bizObject.GetServerTime()
        bizObject = Nothing

        Return TimeNow

PageError:
        Return Now

    End Function

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect(Session("ConsolePage"))

PageError:

    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemAudit.aspx")

PageError:

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemAssociations.aspx")

PageError:

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ChangeProfile.aspx")

PageError:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ChangePassword.aspx")

PageError:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemSearch.aspx")

PageError:

    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemFinance.aspx")

PageError:

    End Sub

    Private Sub Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("Change.aspx")

PageError:

    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemImpactedAreas.aspx")

PageError:

    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemWorklog.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Sets the StartNewProblem flag to "True" for Problem.aspx before moving to that page.
    ''' </summary>
    Private Sub CreateNewProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewProblem.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")
        Response.Redirect("Problem.aspx")

PageError:

    End Sub

    Private Sub CreateNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

PageError:

    End Sub

    Private Sub Problem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Problem.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("Problem.aspx")

PageError:

    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ProblemResolution.aspx")

PageError:

    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("IncidentConsole.aspx")

PageError:

    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window through its web URL, not its disk
    ''' path.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        Dim sFullPath, sSelection As String

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        sSelection = Session("AttachmentSelected")
        ' The URL is built from Session("AttachmentURL"), the problem folder and the item's Value,
        ' with forward slashes between the parts.
        sFullPath = Session("AttachmentURL") & "/Problem" & Session("RecordLockProblemID") & "/" & AttachmentList.SelectedItem.Value
        ' Backslashes and apostrophes are escaped so the URL survives inside a single-quoted
        ' JavaScript literal. For example, "o'brien.doc" becomes "o\'brien.doc".
        sFullPath = Replace(Replace(sFullPath, "\", "\\"), "'", "\'")

        ' Response.Write emits the script ahead of the rendered page, and the browser runs it when
        ' it parses the response.
        Response.Write("<script language='JavaScript'>" & Chr(10))
        Response.Write("window.open('" & sFullPath & "')" & Chr(10))
        Response.Write("</script>" & Chr(10))

        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Streams the selected file from the UNC share as a download, replacing the page's own output.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        Dim sFile As String
        Dim sFullPath As String
        Dim sFullPath2 As Object

        'abort for trap errors
        If Session("Tracing") = "False" Then On Error GoTo PageError

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        sFullPath = Session("AttachmentURL") & "/Problem" & Session("RecordLockProblemID") & "/" & AttachmentList.SelectedItem.Text
        sFullPath2 = Session("AttachmentUNC") & "/Problem" & Session("RecordLockProblemID") & "/" & AttachmentList.SelectedItem.Text
        ' This path uses forward slashes. GetFullPath converts them to the platform separator, so
        ' the prefix check still works.
        EnsureInFolder(Session("AttachmentUNC") & "/Problem" & Session("RecordLockProblemID"), sFullPath2)

        ' output headers so file is treated as download
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        ' transmit file
        sFile = IO.Path.GetFileName(sFullPath)

        ' Headers added above are cleared here and then set again, so the response carries only
        ' the content type and the download file name.
        Response.ClearHeaders() 'remove contentlength so neither contentlength nor file size is displayed
        Response.ClearContent() 'remove last error page if there was an error
        Response.Clear() 'remove the 2 line above if you use the download button to terminate the file(otherwise you will get EasyAccess.biz file not found error)
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        ' The first Flush sends the headers before the file body.
        Response.Flush()

        ' transmit file

        'sFullPath is no longer the complete path for a network drive connection as IIs5 gives a permission denied error, so 
        'sFullPath2 has to be a UNC path(as viewed on the server) and sFullPath has to be the path you see on your computer
        Response.WriteFile(sFullPath2)
        ' Suppressing content and completing the request keep the page markup out of the download.
        ' Unlike Response.End, this does not abort the thread.
        Response.Flush() : Response.SuppressContent = True : Context.ApplicationInstance.CompleteRequest()

        'catch error thrown by the Response.End statement
PageError:

        ' Success also reaches this label. Err.Number is non-zero only after a trapped error.
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Throws ArgumentException unless filePath, once resolved, lies inside folder. This catches
    ''' names containing segments such as "..\".
    ''' </summary>
    Private Sub EnsureInFolder(ByVal folder As String, ByVal filePath As String)
        ' A trailing separator is added to the resolved folder so that "\Problem4" cannot match a
        ' file under "\Problem42".
        Dim baseDir As String = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        ' The comparison ignores case, as Windows file paths do. For example, the folder
        ' "\\srv\att\Problem7" with the file "..\x.txt" resolves to "\\srv\att\x.txt", which does
        ' not start with "\\srv\att\Problem7\", so the call throws.
        If Not System.IO.Path.GetFullPath(filePath).StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("File name is outside the attachment folder.")
        End If
    End Sub
End Class
