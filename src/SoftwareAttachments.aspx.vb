Imports System.IO

Partial Public Class SoftwareAttachments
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
    ''' Page_Load checks the session state, sets the page heading and culture, and translates the
    ''' page on its first request. It then fills AttachmentList with the bare file names of the
    ''' attachments stored for the Software held in Session("RecordLockSoftwareID"). The list is
    ''' built only on the first request; on postbacks the button handlers rebuild it after they
    ''' change the attachments.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objBiz As Object
        Dim rs As ADODB.Recordset
        Dim strFilename As String
        Dim intPosition As Integer
        Dim strFirstError As String
        Dim objSoftwareID As Object

        ' Errors jump to PageError only when Session("Tracing") holds the string "False". Any
        ' other value leaves errors unhandled, so they surface with their full details.
        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Contact logins may not use this page and are sent back to their console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' The heading names the current Software when one is in the session; otherwise a generic
        ' translated caption is used.
        If Not IsNothing(Session("CurrentSoftware")) Then
            AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments for Software") & " " & Session("CurrentSoftware")
        Else
            AttachmentLabel.Text = Application.Item(Session("Language") & " Software Attachments")
        End If

        ' Only a non-zero LCID is applied to the session, so zero or a missing value keeps the
        ' default culture for date and number formatting.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' rs is created here so that it is not Nothing when PageError checks its state.
        rs = New ADODB.Recordset

        ' Tooltips and translated captions are set only on the first request, because control text
        ' set here is carried across postbacks in ViewState.
        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' The record-lock ID identifies the Software being edited, and every attachment operation
        ' on this page is keyed to it.
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            objSoftwareID = Session("RecordLockSoftwareID")
        End If

        ' Without a locked Software there is no folder or record to list attachments for, so the
        ' page shows an informational message box and stops.
        If objSoftwareID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You are not currently updating a Software. Please go to the Search page to update a Software, or the Software page to create a new one.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A record-lock value of -1 is treated as an expired server licence, and no attachments
        ' are listed.
        If objSoftwareID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current server license has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The list is loaded only on the first request. Postbacks keep the items through ViewState
        ' until a handler clears and reloads them.
        If Not (objSoftwareID Is Nothing) And Not Page.IsPostBack Then
            AttachmentList.Items.Clear()

            ' The business object is late-bound through CreateObject. getAttachmentList receives
            ' the record ID, the module name "Software" and the caller's login type, login ID and
            ' session ID, and returns an ADODB recordset.
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getAttachmentList(objSoftwareID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing

            ' When there are no attachments, the recordset is closed and the list is left empty.
            If rs.RecordCount = 0 Then
                rs.Close()
                objBiz = Nothing
                Exit Sub
            Else
                If Not rs.EOF Then
                    rs.MoveFirst()
                End If

                ' Each stored FileName is a full path, and only its last segment is shown in the
                ' list.
                While Not rs.EOF
                    strFilename = rs.Fields("FileName").Value
                    intPosition = 1
                    ' InStr returns the 1-based position of the first backslash, or 0 when there
                    ' is none, and Mid keeps everything after that position. For
                    ' "\\srv\share\Software12\report.pdf" the string shrinks to "\srv\...", then
                    ' "srv\...", then "share\...", then "Software12\report.pdf", then
                    ' "report.pdf". At that point InStr returns 0, Mid(s, 1) returns the whole
                    ' string unchanged, and the loop ends.
                    While intPosition <> 0
                        intPosition = InStr(strFilename, "\")
                        strFilename = Mid(strFilename, intPosition + 1)
                    End While
                    ' Each item's text and value are the bare file name, and the delete, save and
                    ' show handlers rebuild the disk path or URL from it.
                    AttachmentList.Items.Add(strFilename)
                    rs.MoveNext()
                End While
                rs.Close()
                objBiz = Nothing
            End If
        End If
        Exit Sub

' Response.Redirect raises ThreadAbortException to end the request, so that exception is not shown
' as an error. Any other error is shown in a message box, and the recordset is closed if its state
' has the open bit set.
PageError:
        strFirstError = Err.Description
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = ErrorScript(strFirstError)
        If Not rs Is Nothing Then
            If (rs.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Each caption is looked up in Application state under the key "&lt;Language&gt; &lt;English
    ''' text&gt;", the same convention used for every message on this page.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Softwares.Text = Application.Item(Session("Language") & " Software")
        Components.Text = Application.Item(Session("Language") & " Licenses")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        AttachmentLabel.Text = Application.Item(Session("Language") & " Software Attachments")
        ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        SaveToDisk.Text = Application.Item(Session("Language") & " Save Attachment To Disk")
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteYes.Text = Application.Item(Session("Language") & " Yes")
        DeleteNo.Text = Application.Item(Session("Language") & " No")
        AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        SoftwareConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewSoftware.Text = Application.Item(Session("Language") & " Create New Software")
        Logout.Text = Application.Item(Session("Language") & " Logout")

    End Sub

    ''' <summary>
    ''' Tooltips are provided only in English; for other languages the controls have none.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            SearchButton.ToolTip = "Click here to search through Softwares"
            Softwares.ToolTip = "Click here to create and view an Software"
            Components.ToolTip = "Click here to view Components for this Software"
            Attributes.ToolTip = "Click here to view Attributes for this Software"
            Finances.ToolTip = "Click here to view the Finances for this Software"
            Schedule.ToolTip = "Click here to view the Attachments for this Software"
            Audit.ToolTip = "Click here to view the Audit log for this Software"
            Associations.ToolTip = "Click here to view the Associations for this Software"
        End If
    End Sub

    ''' <summary>
    ''' AddAttachment_Click validates the uploaded file name and saves the file under the Software's
    ''' folder in Session("AttachmentUNC"). It then records the file through saveAttachment and
    ''' reloads the list. If recording fails after the file was written, PageError removes the file
    ''' again so that disk and records stay in step.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        Dim objBiz As Object
        ' The array has indices 0 to 5, and indices 0 to 4 are filled below as the record passed
        ' to saveAttachment.
        Dim arrFileInfo(5)
        Dim rs As ADODB.Recordset
        Dim strFilename As String
        Dim intPosition As Integer
        Dim strExtension As String
        Dim strFirstError As String
        Dim objSoftwareID As Object
        Dim strReturnValue As String
        Dim strFileName2 As String
        Dim strUNCName As String
        Dim blnUnrecorded As Boolean

        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' A missing LoggedIn value means the session has timed out, so the user is sent to the
        ' login page with a flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        objSoftwareID = Session("RecordLockSoftwareID")

        If objSoftwareID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating a Software to save an Attachment. Please save this Software first.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' An empty posted file name means the user never picked a file with Browse.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            rs = New ADODB.Recordset
            ' Some browsers send the full client path. The backslash loop strips Windows
            ' directories, and Path.GetFileName also drops any part before a forward slash, so
            ' only a bare name can reach the disk path.
            strUNCName = FileInput.PostedFile.FileName
            strFilename = strUNCName
            intPosition = 1
            While intPosition <> 0
                intPosition = InStr(strFilename, "\")
                strFilename = Mid(strFilename, intPosition + 1)
            End While
            strFilename = Path.GetFileName(strFilename)

            ' An empty name, "." or ".." would make the target resolve to the folder itself or to
            ' its parent, so these names are rejected.
            If strFilename = "" Or strFilename = "." Or strFilename = ".." Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' Files that IsBlockedAttachment flags are refused before anything is written to disk.
            If IsBlockedAttachment(strFilename) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            strFileName2 = Server.MapPath(".")
            ' Each Software has its own folder. For record ID 12 and "report.pdf", the target is
            ' "<AttachmentUNC>\Software12\report.pdf", and this same full path is stored as the
            ' FileName that DeleteYes_Click later matches.
            strUNCName = Session("AttachmentUNC") & "\Software" & objSoftwareID & "\" & strFilename

            ' Names must be unique within a Software's folder because deleting, saving and showing
            ' all locate the file by its bare name; a same-named upload would overwrite the
            ' existing file.
            If File.Exists(strUNCName) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " A file by this name is already attached to the Software. Delete the original before adding this new file of the same name.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            ' The folder is created with the first attachment for the Software.
            If Not (Directory.Exists(Session("AttachmentUNC") & "\Software" & objSoftwareID)) Then
                Directory.CreateDirectory(Session("AttachmentUNC") & "\Software" & objSoftwareID)
            End If

            ' blnUnrecorded is raised only after the file is on disk and lowered only after
            ' saveAttachment returns. A failure between those two points therefore leads PageError
            ' to delete a file that has no database row.
            FileInput.PostedFile.SaveAs(strUNCName)
            blnUnrecorded = True

            ' The record holds the module name, the record ID, the full stored path, the timestamp
            ' and the size in bytes.
            arrFileInfo(0) = "Software"
            arrFileInfo(1) = Session("RecordLockSoftwareID")
            arrFileInfo(2) = strUNCName
            ' The timestamp comes from the business server when ServerTime is "Enabled"; otherwise
            ' the web server clock is used.
            If Session("ServerTime") = "Enabled" Then
                arrFileInfo(3) = GetServerTime()
            Else
                arrFileInfo(3) = Now()
            End If
            arrFileInfo(4) = FileInput.PostedFile.ContentLength

            objBiz = CreateObject("BeldaLia.biz")
            strReturnValue = objBiz.saveAttachment(arrFileInfo, Session("LoginType"), Session("LoginID"), Session.SessionID)
            blnUnrecorded = False
            objBiz = Nothing

            ' The list is rebuilt from the database, so it shows what was actually recorded rather
            ' than only adding the new name.
            AttachmentList.Items.Clear()
            objBiz = CreateObject("BeldaLia.biz")
            rs = objBiz.getAttachmentList(objSoftwareID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
            objBiz = Nothing

            If rs.RecordCount = 0 Then
                rs.Close()
                objBiz = Nothing
                Exit Sub
            Else
                rs.MoveFirst()
                While Not rs.EOF
                    strFilename = rs.Fields("FileName").Value
                    intPosition = 1
                    While intPosition <> 0
                        intPosition = InStr(strFilename, "\")
                        strFilename = Mid(strFilename, intPosition + 1)
                    End While
                    AttachmentList.Items.Add(strFilename)
                    rs.MoveNext()
                End While
                rs.Close()
                objBiz = Nothing
            End If
        End If

        Exit Sub

' Errors are reported unless they come from a redirect, and an uploaded file that never got its
' database record is deleted.
PageError:
        strFirstError = Err.Description
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = ErrorScript(strFirstError)
        If blnUnrecorded Then File.Delete(strUNCName)


    End Sub

    ''' <summary>
    ''' Deletion takes two clicks. This click relabels the button as a question and disables it, and
    ''' it enables Yes and No. DeleteYes_Click or DeleteNo_Click then restores the button states.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        ' Without a selected item there is nothing to confirm, so the message is shown and the
        ' buttons stay as they are.
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    ''' <summary>
    ''' DeleteNo_Click cancels the pending delete by restoring the caption and re-enabling the
    ''' delete button, and it disables Yes and No again.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    ''' <summary>
    ''' DeleteYes_Click removes the selected attachment's database row first and then the file on
    ''' disk. It then reloads the list and resets the confirmation buttons.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        Dim objBiz As Object
        Dim arrData As String
        Dim rs As ADODB.Recordset
        Dim strFilename As String
        Dim intPosition As Integer
        Dim strFirstError As String
        Dim objSoftwareID As Object
        Dim strWhere As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        rs = New ADODB.Recordset
        objSoftwareID = Session("RecordLockSoftwareID")

        ' The stored FileName is the full path built exactly as in AddAttachment_Click, so the
        ' match depends on AttachmentUNC being unchanged since upload. Single quotes in that path
        ' are doubled for the SQL literal, so "O'Neil.doc" is matched as 'O''Neil.doc'.
        strWhere = "EAModule = 'Software' And EAModuleID = " & objSoftwareID & " and Filename = '" & Replace(Session("AttachmentUNC") & "\Software" & Session("RecordLockSoftwareID") & "\" & AttachmentList.SelectedItem.Text, "'", "''") & "'"

        objBiz = CreateObject("BeldaLia.biz")
        ' EADelete is given the table name "Attachments" and the where clause, together with the
        ' same login details passed to every business call.
        arrData = objBiz.EADelete("Attachments", strWhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        'delete file from the hard disk
        File.Delete(Session("AttachmentUNC") & "\Software" & Session("RecordLockSoftwareID") & "\" & AttachmentList.SelectedItem.Text)

        ' The list is reloaded from the database so that it reflects the deletion.
        AttachmentList.Items.Clear()

        'get list of attached files
        objBiz = CreateObject("BeldaLia.biz")
        rs = objBiz.getAttachmentList(objSoftwareID, "Software", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing

        ' The EOF check covers deleting the last attachment, which leaves the list empty.
        If Not rs.EOF Then
            rs.MoveFirst()
        End If

        While Not rs.EOF

            strFilename = rs.Fields("FileName").Value

            intPosition = 1
            While intPosition <> 0
                intPosition = InStr(strFilename, "\")
                strFilename = Mid(strFilename, intPosition + 1)
            End While

            AttachmentList.Items.Add(strFilename)
            rs.MoveNext()
        End While
        rs.Close()

        objBiz = Nothing
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

        Exit Sub

' Any error here, including the one raised when no item is selected and SelectedItem is Nothing,
' is reported as a request to select an attachment.
PageError:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

        strFirstError = Err.Description
    End Sub

    ''' <summary>
    ''' Logout_Click abandons the session so that every per-user value, including the record lock,
    ''' is dropped before the login page loads.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    ''' <summary>
    ''' GetServerTime returns the business server's clock. When errors are being handled it falls
    ''' back to the web server's Now, so an upload still gets a timestamp.
    ''' </summary>
    Public Function GetServerTime() As Date
        Dim objBiz As Object
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        objBiz = CreateObject("BeldaLia.biz")
        GetServerTime = objBiz.GetServerTime
        objBiz = Nothing

        Exit Function

PageError:
        strFirstError = Err.Description
        Return Now
    End Function

    ''' <summary>
    ''' The navigation handlers below only redirect. Their error labels keep the message and show
    ''' nothing, so a redirect's thread abort passes silently.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect(Session("ConsolePage"))

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("Attachments.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareAudit.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareAssociations.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub SoftwareButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("Software.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ChangeProfile.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("ChangePassword.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareSearch.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub Softwares_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Softwares.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("Software.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareLicenses.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareAttributes.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareFinance.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareSchedule.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    ''' <summary>
    ''' CreateNewSoftware_Click clears the lock attempt and the highlighted component, and it sets
    ''' the StartNewSoftware and CreateNewSoftware flags to "True" before going to Software.aspx.
    ''' </summary>
    Private Sub CreateNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        Dim strFirstError As String


        If Session("Tracing") = "False" Then On Error GoTo PageError

        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("SoftwareHighlightedComponentID")

        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")

        ' The related-section buttons are disabled because they depend on an existing Software.
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("SoftwareHighlightedComponentID")

        Response.Redirect("Software.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        Dim strFirstError As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        Response.Redirect("SoftwareComponents.aspx")

        Exit Sub

PageError:
        strFirstError = Err.Description
    End Sub

    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub


    ''' <summary>
    ''' SaveToDisk_Click streams the selected file's bytes so that the browser saves it instead of
    ''' opening it. The file is read from the Software's folder under AttachmentUNC.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        Dim strFirstError As String
        Dim strFilename As String
        Dim objTemp As Object
        Dim strURLName As String

        If Session("Tracing") = "False" Then On Error GoTo PageError

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        strURLName = Session("AttachmentURL") & "/Software" & Session("RecordLockSoftwareID") & "/" & AttachmentList.SelectedItem.Text
        ' Forward slashes are used here next to the backslashes of the UNC root; Windows file APIs
        ' accept either separator.
        objTemp = Session("AttachmentUNC") & "/Software" & Session("RecordLockSoftwareID") & "/" & AttachmentList.SelectedItem.Text

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        strFilename = System.IO.Path.GetFileName(strURLName)

        ' Clearing the headers removes the Content-Type and Content-Disposition values set just
        ' above, which is why they are set a second time before the file is written.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")

        ' The file is sent after the headers, and SuppressContent with Response.End stops the
        ' page, so no page markup follows the file bytes.
        Response.Flush()
        Response.WriteFile(objTemp)
        Response.Flush() : Response.SuppressContent = True
        Response.End()

        Exit Sub

' Any error, such as a missing file on disk, is reported as a request to select an attachment.
PageError:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If
        strFirstError = Err.Description
    End Sub
    ''' <summary>
    ''' ShowAttachment_Click opens the selected attachment in a new browser window through the
    ''' public URL that mirrors the disk layout, AttachmentURL/Software&lt;ID&gt;/&lt;name&gt;.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim strAttachmentURL As String
        Dim strAttachment As String

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        strAttachment = Session("AttachmentSelected")
        strAttachmentURL = Session("AttachmentURL") & "/Software" & Session("RecordLockSoftwareID") & "/" & AttachmentList.SelectedItem.Value

        Response.Write("<script language='JavaScript'>" & vbLf)
        ' JavaScriptStringEncode escapes quotes and backslashes so that a file name cannot end the
        ' string passed to window.open.
        Response.Write("window.open('" & HttpUtility.JavaScriptStringEncode(strAttachmentURL) & "')" & vbLf)
        Response.Write("</script>" & vbLf)

        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' ErrorScript turns error text into a VBScript message box that cannot break its own string or
    ''' the script block. Quotes are doubled, CR and LF become spaces because a literal cannot span
    ''' lines, and "&lt;" is spliced in as Chr(60) so the text cannot close the script tag. For
    ''' example, Bad "x" &lt;y&gt; becomes Bad ""x"" " &amp; Chr(60) &amp; "y&gt;.
    ''' </summary>
    Private Function ErrorScript(ByVal strText As String) As String
        strText = Replace(Replace(Replace(strText, """", """"""), vbCr, " "), vbLf, " ")
        strText = Replace(strText, "<", """ & Chr(60) & """)
        Return "<script language=""vbscript"">MsgBox """ & strText & """, vbExclamation, """ & Session("MsgBoxTitle") & """</script>"
    End Function

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
