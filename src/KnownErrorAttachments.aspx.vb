Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.data.sqlclient
Imports System.IO

''' <summary>
''' Web page that lists, uploads, opens, downloads and deletes file attachments for the known error
''' whose ID is held in Session("RecordLockKnownErrorID"), and that holds navigation buttons to the
''' other known-error pages. Files live on disk under Session("AttachmentUNC") in a folder named
''' KnownError plus the ID. A late-bound business object made with CreateObject keeps the matching
''' rows and returns them as an ADODB recordset. Page_Load fills AttachmentList only on the first
''' request, and AddAttachment_Click and DeleteYes_Click rebuild it after changing the set of files.
''' Deleting takes two clicks: DeleteAttachment_Click arms DeleteYes and DeleteNo, and either of
''' those puts the buttons back; in many handlers error trapping is switched on only when
''' Session("Tracing") is the string "False".
''' </summary>
Public Class KnownErrorAttachments
    Inherits System.Web.UI.Page
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Shows bare file names with the folder part stripped. The selected item is joined onto the
    ''' KnownError&lt;ID&gt; folder to find the file on disk or under Session("AttachmentURL").
    ''' </summary>
    Protected WithEvents AttachmentList As System.Web.UI.WebControls.ListBox
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Opens the selected file by URL in a new browser window, while SaveToDisk streams it from
    ''' disk instead.
    ''' </summary>
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' First step of the two-click delete; its caption changes to a confirmation question while Yes
    ''' and No are armed.
    ''' </summary>
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Confirmation button for a delete. DeleteAttachment_Click enables it, and DeleteYes_Click or
    ''' DeleteNo_Click disables it again.
    ''' </summary>
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Browser file picker whose PostedFile carries the upload that AddAttachment_Click reads.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Heading for the list. loadtooltip sets it first and Page_Load sets it again afterwards, so
    ''' Page_Load's text is shown whenever a lock ID exists.
    ''' </summary>
    Protected WithEvents AttachmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Worklog As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Knowledgebase As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents KnownError As System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Receives client-side VBScript MsgBox markup for messages. Page_Load empties it on every
    ''' request, so a message shows only on the response that set it.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs InitializeComponent during Init, before Page_Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request. It sends contact logins back to their console, applies the session
    ''' culture, resets the message and tooltips, translates captions on a first non-English load,
    ''' and loads the attachment list for the locked known error on the first request only.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ProductID As Object
        Dim oEAAdmin As Object
        Dim sFilename As String
        Dim nPosition As Integer

        'Check for redirects to other pages
        If Session("Tracing") = "False" Then On Error GoTo NoError
        ' Contact logins are redirected away, and Response.Redirect ends the request, so nothing
        ' below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Session.LCID is set only for a stored non-zero value, so a missing or zero LCID leaves
        ' the current culture in place for date and number formatting.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ErrorMessage.Text = ""
        Dim objRs As New ADODB.Recordset
        'Add the tool tips
        Call loadtooltip()

        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Call Translate()
        End If

        ' Get record lock details for current incident
        If Not IsNothing(Session("RecordLockKnownErrorID")) Then
            ProductID = Session("RecordLockKnownErrorID")
            ' Heading text is looked up under the key "<language> Attachments for Known Error",
            ' such as "English Attachments for Known Error", and the ID is appended after a space.
            Me.AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments for Known Error") & " " & ProductID
        End If

        'If no record lock is set, display an error and stop
        If ProductID Is Nothing Then
            ' Without a lock ID the message is shown and the list is left untouched. The Nothing
            ' test works because ProductID is assigned only inside the preceding If.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You are not currently updating a Problem.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A lock ID of -1 is treated as an expired server license rather than a real known error,
        ' and nothing is loaded. Under Option Strict Off the Object value compares numerically.
        If ProductID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Your current server license has expired. Please contact your .Biz Administrator.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '--------------------------------------
        If Not ProductID Is Nothing And Page.IsPostBack = False Then

            ' Cleared before filling so that no entry appears twice.
            AttachmentList.Items.Clear()

            'Instantiate Business object
            oEAAdmin = CreateObject("EasyAccess.biz")
            ' Rows for module "KnownError" with this ID are requested, passing the login type,
            ' login ID and session ID. The FileName field is stripped below to its last backslash
            ' segment.
            objRs = oEAAdmin.getAttachmentList(ProductID, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty result only closes the recordset. The other branch still guards MoveFirst
            ' with an EOF test.
            If objRs.RecordCount = 0 Then
                objRs.Close()
                oEAAdmin = Nothing
            Else

                If objRs.EOF <> True Then objRs.MoveFirst()
                While objRs.EOF <> True
                    sFilename = objRs.Fields("FileName").value
                    nPosition = 1
                    ' Each pass drops everything up to and including the first backslash. When
                    ' none is left, InStr returns 0 and Mid(s, 1) returns s unchanged, which ends
                    ' the loop. For example, "C:\Docs\a.txt" becomes "Docs\a.txt", then "a.txt",
                    ' then stays "a.txt".
                    While nPosition <> 0
                        nPosition = InStr(sFilename, "\")
                        sFilename = Mid(sFilename, nPosition + 1)
                    End While

                    ' Adding a string sets both Text and Value to the bare name.
                    ' ShowAttachment_Click reads it as Value, and the delete and download handlers
                    ' read it as Text.
                    Me.AttachmentList.Items.Add(sFilename)
                    objRs.MoveNext()
                End While

                objRs.Close()
                oEAAdmin = Nothing

            End If

        End If

' Target of the error jump: a trapped error ends the load with whatever the list and message held
' at that point.
NoError:

    End Sub

    ''' <summary>
    ''' Sets each caption from Application items keyed by the session language, a space and the
    ''' English caption. With language "French", SearchButton gets Application("French Search"), and
    ''' the Yes and No buttons get the same treatment.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.KnownError.Text = Application.Item(Session("Language") & " Known Error")
        Me.Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Me.Resolution.Text = Application.Item(Session("Language") & " Resolution")
        Me.AttachmentsButton.Text = Application.Item(Session("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session("Language") & " Audit")
        Me.MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        Me.HelpLink.Text = Application.Item(Session("Language") & " Help")
        Me.ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Me.LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        Me.LinkButton2.Text = Application.Item(Session("Language") & " My Known Errors")
        Me.LinkButton3.Text = Application.Item(Session("Language") & " New Known Error")
        Me.Knowledgebase.Text = Application.Item(Session("Language") & " Search Knowledgebase")
        Me.Logout.Text = Application.Item(Session("Language") & " Logout")
        Me.ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        Me.SaveToDisk.Text = Application.Item(Session("Language") & " Save To Disk")
        Me.DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        Me.AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        Me.DeleteYes.Text = Application.Item(Session("Language") & " Yes")
        Me.DeleteNo.Text = Application.Item(Session("Language") & " No")

    End Sub
    ''' <summary>
    ''' Sets English tooltips and a heading, but only when the language is "English", so other
    ''' languages get no tooltips. It runs on every request before Page_Load sets the heading, so
    ''' Page_Load's heading replaces this one whenever a lock ID exists.
    ''' </summary>
    Private Sub loadtooltip()
        'Add Tool Tips if the language is English
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Current Page - Search Known Errors"
            Me.KnownError.ToolTip = "Click here to create and update Known Errors"
            Resolution.ToolTip = "Click here to create and update Known Errors"
            Me.Worklog.ToolTip = "Click here to create and update Worklogs"
            Associations.ToolTip = "Click here to view and update Associations"
            AttachmentsButton.ToolTip = "Click here to view and update Attachments"
            Me.Audit.ToolTip = "Click here to view Audit History for this Known Error"
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            AttachmentLabel.Text = "Attachments for Known Error" & Session("RecordLockKnownErrorID")
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Uploads the chosen file. It checks the session and the lock, reduces the client file name to
    ''' its last segment and validates it, and refuses a name already in the known error's folder.
    ''' It then saves the file under Session("AttachmentUNC")\KnownError&lt;ID&gt;, records it
    ''' through the business object, and reloads the list.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim ProductID As Object
        Dim oEAAdmin As Object
        Dim objRs As ADODB.Recordset
        Dim sFilename As String
        Dim nPosition As Integer
        Dim arrValues(5) As Object
        Dim sReturn As String
        Dim sMapFile As String

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        'Check for a timeout
        If Session("LoggedIn") Is Nothing Then
            ' A missing LoggedIn value means the session timed out. The redirect ends the request
            ' before any upload work.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Get record lock details for current incident
        ProductID = Session("RecordLockKnownErrorID")

        'Clear error message
        sReturn = ""

        'If no record lock is set, display an error and stop
        If ProductID Is Nothing Then
            ' No lock ID in session means there is no known error to attach to, so nothing is
            ' saved.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You are not currently updating a Known Error.") & "" & _
        """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check to see if a file has been selected on the client machine
        If FileInput.PostedFile.FileName = "" Then
            ' An empty posted file name means the Browse box was left blank.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Write the file to disk
        objRs = New ADODB.Recordset

        Dim sSaveFilename As String

        ' A posted name may carry a full client path such as "C:\Docs\a.txt". The loop below keeps
        ' only "a.txt", the same stripping used when listing.
        sSaveFilename = FileInput.PostedFile.FileName
        sFilename = sSaveFilename
        Dim nPosition1 As Integer

        nPosition1 = 1
        While nPosition1 <> 0
            nPosition1 = InStr(sFilename, "\")
            sFilename = Mid(sFilename, nPosition1 + 1)
        End While

        ' Rejects names that cannot be a single file-name segment, such as "..", or that hold
        ' characters like ":" or "/", before they are joined into a server path.
        If Not IsAttachmentName(sFilename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A True result from IsBlockedAttachment for the bare name stops the upload before
        ' anything reaches disk.
        If IsBlockedAttachment(sFilename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        sMapFile = Server.MapPath(".")
        ' The target path is the UNC root, a folder named KnownError plus the ID, then the bare
        ' name. ID 42 and "a.txt" give <AttachmentUNC>\KnownError42\a.txt.
        sSaveFilename = Session("AttachmentUNC") & "\KnownError" & ProductID & "\" & sFilename

        ' An existing file of the same name is never overwritten; the user must delete the earlier
        ' attachment first.
        If IO.File.Exists(sSaveFilename) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " A file by this name is already attached to the Known Error. Please delete the original before adding this new file of the same name.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' The per-known-error folder is created on the first upload for that ID. CreateDirectory
        ' also builds any missing parent folders.
        If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\KnownError" & ProductID) Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\KnownError" & ProductID)
        End If

        ' The file is written to disk first, and the row recorded below stores this same full
        ' path.
        FileInput.PostedFile.SaveAs(sSaveFilename)

        'Instantiate BO and call Biz save Function
        arrValues(0) = "KnownError"
        ' Array layout passed to saveAttachment: 0 is the module name, 1 the known error ID, 2 the
        ' full saved path with single quotes doubled, 3 the attach time, and 4 the size in bytes.
        arrValues(1) = Session("RecordLockKnownErrorID")
        ' Doubling quotes turns it's.txt into it''s.txt, the form a SQL string literal needs.
        ' DeleteYes_Click doubles the name the same way when it matches this path.
        arrValues(2) = Replace(sSaveFilename, "'", "''")
        ' Both branches yield the web server's clock, because GetServerTime returns Now().
        If Session("ServerTime") = "Enabled" Then
            arrValues(3) = GetServerTime()
        Else
            arrValues(3) = Now()
        End If
        ' ContentLength is the upload size in bytes.
        arrValues(4) = FileInput.PostedFile.ContentLength


        oEAAdmin = CreateObject("EasyAccess.biz")
        sReturn = oEAAdmin.saveAttachment(arrValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEAAdmin = Nothing

        'Refresh Document list and Delete confirmation
        AttachmentList.Items.Clear()
        'Instantiate Business object
        oEAAdmin = CreateObject("EasyAccess.biz")
        objRs = oEAAdmin.getAttachmentList(ProductID, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' A zero count closes the recordset and leaves the list cleared.
        If objRs.RecordCount = 0 Then
            objRs.Close()
            oEAAdmin = Nothing
            Exit Sub
        Else

            ' MoveFirst runs without an EOF guard because the count was non-zero.
            objRs.MoveFirst()
            While objRs.EOF <> True
                sFilename = objRs.Fields("FileName").value
                nPosition = 1
                While nPosition <> 0
                    nPosition = InStr(sFilename, "\")
                    sFilename = Mid(sFilename, nPosition + 1)
                End While

                Me.AttachmentList.Items.Add(sFilename)
                objRs.MoveNext()
            End While

            objRs.Close()
            oEAAdmin = Nothing

        End If

' With tracing off, an error in any step above lands here, and the method ends with no message to
' the user.
NoError:
    End Sub

    'The following functions are only called if a file attachment hyperlink is clicked
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        ' Opens the selected attachment in a new browser window through its URL rather than
        ' streaming it. Unlike most handlers here, this one sets no error trap.
        Dim sLocation As String
        Dim AttachmentGUID As String

        'Redirect if your session has expired
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Check that they have selected an item to display and report an error if they haven't
        If IsNothing(Me.AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        AttachmentGUID = Session("AttachmentSelected")
 
        ' The URL is Session("AttachmentURL"), "/KnownError" and the ID, "/", then the item's
        ' Value, which equals its bare file name. ID 42 and "a.txt" give
        ' <AttachmentURL>/KnownError42/a.txt.
        sLocation = Session("AttachmentURL") & "/KnownError" & Session("RecordLockKnownErrorID") & "/" & Me.AttachmentList.SelectedItem.Value
        ' Backslashes are doubled first and quotes escaped second, so the value holds up inside
        ' the single-quoted JavaScript string. Doing quotes first would have their added backslash
        ' doubled too, leaving the quote bare. For example, it's.txt becomes it\'s.txt.
        sLocation = Replace(Replace(sLocation, "\", "\\"), "'", "\'")

        'Display the selected attachment
        Response.Write("<script language='JavaScript'>" & Chr(10))
        ' Written straight into the response ahead of the page markup. The browser runs it as the
        ' page loads and opens the file in a new window.
        Response.Write("window.open('" & sLocation & "')" & Chr(10))
        Response.Write("</script>" & Chr(10))

    End Sub
    ''' <summary>
    ''' First step of deletion. After a selection check it only changes button state and puts "Are
    ''' you sure?" in the caption; nothing is deleted until DeleteYes_Click.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        'Check for a timeout
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Check that they have selected an item to delete and report an error if they haven't
        If IsNothing(Me.AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'The following two statements change the view choices to prevent other actions from occurring
        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        ' Under Option Strict Off, the integers 0 and 1 convert to False and True. DeleteYes_Click
        ' reads the selection again when it is clicked, so the item selected at that moment is the
        ' one deleted.
        DeleteAttachment.Enabled = 0
        DeleteYes.Enabled = 1
        DeleteNo.Enabled = 1

NoError:

    End Sub
    ''' <summary>
    ''' Cancels the confirmation by restoring the caption and button states that
    ''' DeleteAttachment_Click changed. Here On Error Resume Next applies whatever the tracing
    ''' setting is.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        On Error Resume Next
        'Check for a timeout
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = 1
        DeleteYes.Enabled = 0
        DeleteNo.Enabled = 0

    End Sub
    ''' <summary>
    ''' Second step of deletion. It removes the row and then the file for the selected name, reloads
    ''' the list, and returns the buttons to their normal state.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click

        Dim strCriteria As String
        Dim sReturn As String
        Dim oEAAdmin As Object
        Dim sFileName As String
        Dim nPosition As Integer
        Dim ProductID As Object

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error Resume Next

        'Check for a timeout
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objRs As New ADODB.Recordset

        ProductID = Session("RecordLockKnownErrorID")

        ' Checks that the selected name is one valid file-name segment before it is joined into a
        ' path and into criteria text.
        If Not IsAttachmentName(AttachmentList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Delete associated records from the DB
        strCriteria = "EAModule = 'KnownError' And EAModuleID = " & ProductID & " and Filename = '" & Session("AttachmentUNC") & "\KnownError" & Session("RecordLockKnownErrorID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

        'Instantiate Business object
        oEAAdmin = CreateObject("EasyAccess.biz")
        ' The criteria match by module "KnownError", the ID and the full stored path, such as
        ' Filename = '<AttachmentUNC>\KnownError42\it''s.txt', with quotes in the name doubled for
        ' the SQL literal. They are passed to EADelete with "Attachments" as the first argument,
        ' and the file itself is deleted from disk afterwards.
        sReturn = oEAAdmin.EADelete("Attachments", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEAAdmin = Nothing

        'Delete the Attachment and file from disk
        System.IO.File.Delete(Session("AttachmentUNC") & "\KnownError" & Session("RecordLockKnownErrorID") & "\" & AttachmentList.SelectedItem.Text)

        'Populate list box with attachments
        AttachmentList.Items.Clear()

        'Instantiate Business object
        oEAAdmin = CreateObject("EasyAccess.biz")
        ' The list is reloaded after both deletes. EOF is tested instead of RecordCount, so an
        ' empty result only leaves the list cleared.
        objRs = oEAAdmin.getAttachmentList(ProductID, "KnownError", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If objRs.EOF <> True Then objRs.MoveFirst()
        While objRs.EOF <> True
            sFilename = objRs.Fields("FileName").value
            nPosition = 1
            While nPosition <> 0
                nPosition = InStr(sFilename, "\")
                sFilename = Mid(sFilename, nPosition + 1)
            End While

            Me.AttachmentList.Items.Add(sFilename)
            objRs.MoveNext()
        End While

        objRs.Close()
        oEAAdmin = Nothing

        'The following two statements change the view choices to allow other actions to occur
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        ' Same reset as DeleteNo_Click, and it runs whether or not the delete steps succeeded.
        DeleteAttachment.Enabled = 1
        DeleteYes.Enabled = 0
        DeleteNo.Enabled = 0

        ' Any error skipped along the way leaves Err.Number non-zero, and it is reported with the
        ' missing-selection message.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " """ & ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

NoError:
    End Sub
    ''' <summary>
    ''' Releases every record lock whose LockOwner is this login, records agent status "Logged Out",
    ''' ends the session and returns to the login page. With tracing off, a failing call is skipped
    ''' so that logout still completes.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        Dim strCriteria As String
        Dim sReturn As Object
        Dim strLoginID As String
        Dim oEAAdmin As Object
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error Resume Next

        ' Quotes in the login ID are doubled for the SQL literal, so ab'c becomes 'ab''c'.
        strCriteria = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"

        'Instantiate Business object
        oEAAdmin = CreateObject("EasyAccess.biz")
        sReturn = oEAAdmin.EADelete("RecordLock", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEAAdmin = Nothing

        strLoginID = Replace(Session("LoginID"), "'", "''")

        'Instantiate Business object
        oEAAdmin = CreateObject("EasyAccess.biz")
        sReturn = oEAAdmin.SaveAgentStatus(strLoginID, "Logged Out", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oEAAdmin = Nothing

        ' Abandon must come before the redirect, because Response.Redirect ends the request.
        Session.Abandon()
        Response.Redirect("Login.aspx")

NoError:
    End Sub
    ''' <summary>
    ''' Returns the web server's local time from Now(). AddAttachment_Click uses it when
    ''' Session("ServerTime") is "Enabled".
    ''' </summary>
    Public Function GetServerTime() As DateTime

        If Session("Tracing") = "False" Then On Error GoTo NoError
        GetServerTime = Now()
NoError:
    End Function

    ''' <summary>
    ''' Has no Handles clause, so no control declared in this class is bound to it. It sends the
    ''' browser to KnownError.aspx.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("KnownError.aspx")
    End Sub
    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Contact.aspx")
    End Sub

    ''' <summary>
    ''' After the timeout check, opens Session("ReportsURL") in a new window by writing a script
    ''' into the response. Like the other handlers without a Handles clause, no declared control is
    ''' bound to it here.
    ''' </summary>
    Private Sub ReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim ReportsURL As String
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        'Check for a timeout
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Open Reports URL
        ReportsURL = Session("ReportsURL")

        Response.Write("<script language='JavaScript'>" & Chr(10))
        Response.Write("window.open('" & ReportsURL & "')" & Chr(10))
        Response.Write("</script>" & Chr(10))

NoError:
    End Sub

    ''' <summary>
    ''' Returns to the console page stored in the session.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Response.Redirect(Session("ConsolePage"))
NoError:
    End Sub
    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Response.Redirect("KnownErrorWorklog.aspx")
NoError:
    End Sub

    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentsButton.Click
        Response.Redirect("Attachments.aspx")
    End Sub

    Private Sub Contact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Contact.aspx")
    End Sub

    Private Sub KnowledgebaseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Knowledgebase.aspx")
    End Sub
    Private Sub Company_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Company.aspx")
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Response.Redirect("KnownErrorAudit.aspx")
NoError:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError
        Response.Redirect("KnownErrorAssociations.aspx")
NoError:
    End Sub

    Private Sub IncidentButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("KnownError.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError
        Response.Redirect("ChangeProfile.aspx")
NoError:
    End Sub
    ''' <summary>
    ''' Sets StartNewKnownError to "True" before opening KnownError.aspx. Remove followed by Add
    ''' replaces any earlier value.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Session.Remove("StartNewKnownError")
        Session.Add("StartNewKnownError", "True")
        Response.Redirect("KnownError.aspx")
NoError:
    End Sub

    ''' <summary>
    ''' Sets Priority1Redirect to "True" and drops the stored SearchDatagridPage value before
    ''' opening Search.aspx.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")

        Session.Remove("SearchDatagridPage")
        Response.Redirect("Search.aspx")

NoError:
    End Sub
    ''' <summary>
    ''' Sets OpenKnownErrorRedirect to "True" and drops the stored KnownErrorSearchDatagridPage
    ''' value before opening KnownErrorSearch.aspx.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "True")

        Session.Remove("KnownErrorSearchDatagridPage")
        Response.Redirect("KnownErrorSearch.aspx")
NoError:
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError
        Response.Redirect("ChangePassword.aspx")
NoError:
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError
        Response.Redirect("KnownErrorSearch.aspx")
NoError:
    End Sub
    ''' <summary>
    ''' Copies the known error's product, version, platform and database from session into
    ''' KBSearchTier1 to 4, then sets KBKnownErrorSearch. Each tier is removed first, so when a
    ''' known-error value is missing the tier stays absent instead of keeping a value from an
    ''' earlier search.
    ''' </summary>
    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click

        'Bypass Solutions page
        Session.Remove("KBSearchTier1")
        If Not IsNothing(Session("KnownErrorProduct")) Then
            Session.Add("KBSearchTier1", Session("KnownErrorProduct"))
        End If

        'Bypass Solutions page
        Session.Remove("KBSearchTier2")
        If Not IsNothing(Session("KnownErrorVersion")) Then
            Session.Add("KBSearchTier2", Session("KnownErrorVersion"))
        End If

        'Bypass Solutions page
        Session.Remove("KBSearchTier3")
        If Not IsNothing(Session("KnownErrorPlatform")) Then
            Session.Add("KBSearchTier3", Session("KnownErrorPlatform"))
        End If

        'Bypass Solutions page
        Session.Remove("KBSearchTier4")
        If Not IsNothing(Session("KnownErrorDatabase")) Then
            Session.Add("KBSearchTier4", Session("KnownErrorDatabase"))
        End If

        Session.Remove("KBKnownErrorSearch")
        Session.Add("KBKnownErrorSearch", "True")

        Response.Redirect("KnowledgebaseSearch.aspx")

    End Sub
    ''' <summary>
    ''' Streams the selected file from the KnownError&lt;ID&gt; folder under
    ''' Session("AttachmentUNC") to the browser as a download, instead of linking to its URL.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        'Downloads are performed as Shared Attachments only, not using the content management global file saving function
        Dim sLocation As String
        Dim sFilename As String
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError
        'Check for a timeout
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        'Check that they have selected an item to display and report an error if they haven't
        If IsNothing(Me.AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " """ & _
                    ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Applies the same name rule as upload and delete before the name is joined into the file
        ' path.
        If Not IsAttachmentName(Me.AttachmentList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " """ & _
                    ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Get File Name for Download; use relative Attachment URL specified in the web.config file

        sLocation = Session("AttachmentURL") & "/KnownError" & Session("RecordLockKnownErrorID") & "/" & Me.AttachmentList.SelectedItem.Text
        ' The disk path uses "/" between parts, such as <AttachmentUNC>/KnownError42/a.txt.
        ' Windows file APIs accept either separator.
        sFilename = Session("AttachmentUNC") & "/KnownError" & Session("RecordLockKnownErrorID") & "/" & Me.AttachmentList.SelectedItem.Text


        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=" & """" & AttachmentList.SelectedItem.Text & """")


        Dim basename As String
        basename = Path.GetFileName(sLocation)

        ' ClearHeaders and Clear drop the headers and any buffered output set so far, which is why
        ' the content type and disposition are set again below.
        Response.ClearHeaders()
        Response.ClearContent()


        Response.Clear()


        Response.ContentType = "application/octet-stream"
        ' This header asks the browser to save the file rather than display it, for example
        ' attachment; filename="a.txt".
        Response.AddHeader("Content-Disposition", "attachment; filename=" & """" & AttachmentList.SelectedItem.Text & """")
        Response.Flush()
        ' WriteFile sends the file from disk into the response. A missing file raises an error,
        ' which lands at NoError when tracing is off.
        Response.WriteFile(sFilename)
        ' SuppressContent and CompleteRequest keep the page's own markup from being appended after
        ' the file bytes, and skip the rest of the page pipeline.
        Response.Flush() : Response.SuppressContent = True : Context.ApplicationInstance.CompleteRequest()
NoError:
        ' Also reached on success, when Err.Number is 0, so the message shows only after a trapped
        ' error jumped here.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " """ & _
                    ", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Response.Redirect("IncidentConsole.aspx")
NoError:
    End Sub

    Private Sub KnownError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KnownError.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Response.Redirect("KnownError.aspx")
NoError:
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        'Check for a tracing variable
        If Session("Tracing") = "False" Then On Error GoTo NoError

        Response.Redirect("KnownErrorResolution.aspx")
NoError:
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' True only for a non-empty name that is not "." or ".." and contains none of
    ''' Path.GetInvalidFileNameChars, which on Windows include "\", "/", ":" and "*". A passing name
    ''' is therefore one segment: "a.txt" passes and "..\x.txt" fails.
    ''' </summary>
    Private Function IsAttachmentName(ByVal sName As String) As Boolean
        If sName Is Nothing OrElse sName = "" OrElse sName = "." OrElse sName = ".." Then Return False
        Return sName.IndexOfAny(Path.GetInvalidFileNameChars()) < 0
    End Function


End Class
