Imports System.IO

''' <summary>
''' Web page for the files attached to the knowledgebase entry whose ID is held in
''' Session("RecordLockKBID"). Each file is stored in a folder named "k" plus that ID under
''' Session("AttachmentUNC"), is opened through the matching path under Session("AttachmentURL"),
''' and is also recorded through the COM business object. The list box is always rebuilt from those
''' records rather than from the folder.
''' </summary>
Public Class KnowledgebaseAttachments
    Inherits System.Web.UI.Page

    Protected WithEvents Form2 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents YesButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Browser file picker read by AddAttachment_Click. PostedFile.FileName is empty when the user
    ''' has not chosen a file.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents AddAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttachment As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' DeleteYes and DeleteNo form the confirmation pair. DeleteAttachment_Click enables them, and
    ''' either answer disables them again, so they are clickable only between a delete request and
    ''' its answer.
    ''' </summary>
    Protected WithEvents DeleteYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteNo As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds bare file names with the folder stripped. Items are added from a String, so each
    ''' item's Text and Value are the same name.
    ''' </summary>
    Protected WithEvents KBAttachments As System.Web.UI.WebControls.ListBox
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Knowledgebase As System.Web.UI.WebControls.Button
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents KeywordsButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Receives whole script blocks that pop up a client-side message box. Page_Load clears it on
    ''' every request so a message is not shown again on a later postback.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' The steps run in this order: error trapping, locale, the permission check, the login check,
    ''' first-load setup of texts, the back link, and finally the first-load attachment list. An
    ''' early Exit Sub or redirect skips everything after it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' When Session("Tracing") is anything other than "False", no handler is installed and
        ' runtime errors surface. Otherwise any error jumps to ErrorHandler at the end, skipping
        ' the remaining steps, including SetLoginView.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ErrorMessage.Text = ""

        Dim intIndex As Integer
        Dim strFilename As String
        Dim varKBID As Object
        Dim objEasy As Object
        Dim rsKBEntries As ADODB.Recordset

        ' A stored LCID of 0 is treated as unset, so the session keeps its current culture.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' Apostrophes are doubled before the ID is passed on. The check asks for "Read" on the
        ' "Incident" module. A False result, including the False returned when CheckPermissions
        ' traps an error, shows the message and stops here, so the list is never loaded.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to view the Knowledgebase") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'Verify that they're still logged in
        If (Session("LoginType") <> "Contact") And (Session("LoginType") <> "Agent") And (Session("LoginType") <> "LDAP-Agent") And (Session("LoginType") <> "LDAP-Contact") Then
            ' Only login types outside the four named above reach this lookup. Those four types
            ' skip it entirely.
            If StillLoggedIn() = False Then
                Response.Redirect("Login.aspx")
            End If
        End If

        'Load tooltips
        If Page.IsPostBack = False Then
            ' LoadTooltips sets a tooltip only for English, and only on the first request. On
            ' later postbacks the tooltip is kept in the button's view state.
            LoadTooltips()
        End If

        'Load Translations
        If Session("Language") <> "English" Then
            If Page.IsPostBack = False Then
                ' Translation runs only on the first request. The translated button texts are
                ' carried forward in view state, so repeating the lookups on postbacks is not
                ' needed.
                Translate()
            End If
        End If

        'If an Incident is being updated, then show the Back To Incident button
        If Not IsNothing(Session("RecordLockIncidentID")) Then
            ' The link is shown whenever an incident lock ID is in the session. Its caption ends
            ' with that ID, for example "Back to Incident 17".
            GoBack.Visible = True
            GoBack.Text = Application.Item(Session("Language") & " Back to Incident") & " " & Session("RecordLockIncidentID")
        End If

        rsKBEntries = New ADODB.Recordset
        varKBID = Session("RecordLockKBID")
        ' Not applies to the Is test, so the list loads only on a first request that has a
        ' knowledgebase lock. Postbacks rely on the list box's view state, and the event handlers
        ' rebuild it themselves after changes.
        If Not varKBID Is Nothing And Page.IsPostBack = False Then
            ' The caption is built from the translated phrase plus the entry ID.
            AttachmentLabel.Text = Application.Item(Session("Language") & " Attachments for Knowledgebase") & " " & varKBID
            objEasy = CreateObject("EasyAccess.biz")
            rsKBEntries = objEasy.getKBEntry(varKBID, Session("LoginType"), Session("LoginID"), Session.SessionID)
            rsKBEntries.Close()
            objEasy = Nothing

            If IsNothing(KBAttachments.SelectedItem) = False Then
                Session.Add("AttachmentSelected", KBAttachments.SelectedItem.Value)
                Session.Add("AttachmentSelectedIndex", KBAttachments.SelectedIndex)
            End If

            'Clear the list of Attachments
            KBAttachments.Items.Clear()

            'Load Knowledgebase's Attachments
            objEasy = CreateObject("EasyAccess.biz")
            ' Rows are filtered by the entry ID and the module name "KnowledgeBase". Each row's
            ' FileName holds the full stored path, not just the name.
            rsKBEntries = objEasy.getAttachmentList(varKBID, "KnowledgeBase", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty result leaves the list empty after the Clear above.
            If rsKBEntries.RecordCount = 0 Then
                rsKBEntries.Close()
                objEasy = Nothing
            Else
                If Not rsKBEntries.EOF Then rsKBEntries.MoveFirst()
                While rsKBEntries.EOF = False
                    strFilename = rsKBEntries.Fields("FileName").Value
                    intIndex = 1
                    ' InStr finds the first backslash and Mid keeps what follows it, repeating
                    ' until none remain. For example, "D:\Att\k42\x.pdf" becomes "Att\k42\x.pdf",
                    ' then "k42\x.pdf", then "x.pdf". When InStr returns 0, Mid(s, 1) returns the
                    ' string unchanged and the loop ends.
                    Do While intIndex <> 0
                        intIndex = InStr(strFilename, "\")
                        strFilename = Mid(strFilename, intIndex + 1)
                    Loop
                    KBAttachments.Items.Add(strFilename)
                    rsKBEntries.MoveNext()
                End While
                rsKBEntries.Close()
                objEasy = Nothing
            End If
        End If

        'Set the login links
        SetLoginView()

' Normal completion also falls through this label. Because nothing follows it, trapped errors end
' the load silently and the page renders with whatever had been set so far.
ErrorHandler:
    End Sub

    Private Sub LoadTooltips()
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to Search for Knowledgebase Entries"
        End If
    End Sub

    ''' <summary>
    ''' Each caption is looked up in Application state under the key formed by the session language,
    ''' a space, and the English phrase. For example, language "French" gives the key "French
    ''' Search".
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Me.Knowledgebase.Text = Application.Item(Session("Language") & " Knowledgebase")
        ResolutionButton.Text = Application.Item(Session("Language") & " Resolution")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        KeywordsButton.Text = Application.Item(Session("Language") & " Keywords")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        Me.IncidentConsole.Text = Application.Item(Session("Language") & " Incident Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Incidents")
        ShowAttachment.Text = Application.Item(Session("Language") & " Show Attachment")
        LinkButton1.Text = Application.Item(Session("Language") & " Priority 1 Incidents")
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        SaveToDisk.Text = Application.Item(Session("Language") & " Save To Disk")
        AddAttachment.Text = Application.Item(Session("Language") & " Add Attachment")
        DeleteYes.Text = Application.Item(Session("Language") & " Yes")
        DeleteNo.Text = Application.Item(Session("Language") & " No")
        StartNewIncident.Text = Application.Item(Session("Language") & " Start New Incident")
    End Sub
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("KnowledgebaseSearch.aspx")
    End Sub

    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    ''' <summary>
    ''' Upload runs in this order: session check, entry lock check, file-chosen check, reducing the
    ''' name, the blocked-type check, the duplicate check, folder creation, the disk save, the
    ''' database record, and finally a list rebuild.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        Dim strFilename As String
        Dim intIndex As Integer
        Dim strPath As String
        Dim varKBID As Object
        Dim objEasy As Object
        Dim objEasy2 As Object
        Dim rsAttachments As ADODB.Recordset
        Dim strResult As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A missing LoggedIn entry means the session has lapsed. The user is sent to the login
        ' page with the timeout flag set.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        ' An attachment needs an entry ID for both the folder name and the record, so nothing is
        ' saved until the knowledgebase entry itself has been saved and locked.
        If Session("RecordLockKBID") Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You must be updating a Knowledgebase to save an Attachment. Please save this Knowledgebase first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        rsAttachments = New ADODB.Recordset
        'Strip off the filename from the path
        strPath = FileInput.PostedFile.FileName
        ' The loop strips any client-side folder path the browser sent with the name.
        ' Path.GetFileName then removes anything left after other separators. For example,
        ' "C:\docs\x.pdf" becomes "x.pdf".
        intIndex = 1
        Do While intIndex <> 0
            intIndex = InStr(strPath, "\")
            strPath = Mid(strPath, intIndex + 1)
        Loop
        strPath = Path.GetFileName(strPath)

        ' The decision is made from the bare file name alone. When it returns True, nothing is
        ' written to disk or to the database.
        If IsBlockedAttachment(strPath) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check for a duplicate filename attachment
        strPath = Session("AttachmentUNC") & "\k" & Session("RecordLockKBID") & "\" & strPath
        ' A file with the same name already in the entry's folder blocks the upload. Without this
        ' check, SaveAs would overwrite the existing file while a second record was added.
        If System.IO.File.Exists(strPath) = True Then
            'Duplicate file name discovered
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " A file by this name is already attached to the Incident. Please delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'Make sure directory exists
        If System.IO.Directory.Exists(Session("AttachmentUNC") & "\k" & Session("RecordLockKBID")) = False Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\k" & Session("RecordLockKBID"))
        End If

        'Add the file
        FileInput.PostedFile.SaveAs(strPath)

        'Form the Attachment record
        Dim varAttachment(5) As Object
        ' The array has six slots, 0 to 5. The slots filled here are the module name, the entry
        ' ID, the full path with apostrophes doubled, the timestamp, and the size in bytes.
        varAttachment(0) = "KnowledgeBase"
        varAttachment(1) = Session("RecordLockKBID")
        varAttachment(2) = Replace(strPath, "'", "''")
        ' When server time is "Enabled", the database clock is used through GetServerTime.
        ' Otherwise the web server's clock is used.
        If Session("ServerTime") = "Enabled" Then
            varAttachment(3) = GetServerTime()
        Else
            varAttachment(3) = Now
        End If
        varAttachment(4) = FileInput.PostedFile.ContentLength

        varKBID = Session("RecordLockKBID")
        objEasy = CreateObject("EasyAccess.biz")
        ' The list is rebuilt from the stored records straight after this call, so the new file
        ' appears only if this save recorded it.
        strResult = objEasy.saveAttachment(varAttachment, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasy = Nothing

        'Update Attachment List
        KBAttachments.Items.Clear()
        objEasy2 = CreateObject("EasyAccess.biz")
        rsAttachments = objEasy2.getAttachmentList(varKBID, "KnowledgeBase", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Leaving here on an empty result keeps the list empty after the Clear above.
        If rsAttachments.RecordCount = 0 Then
            rsAttachments.Close()
            objEasy2 = Nothing
            Exit Sub
        Else
            'get all attachment names
            rsAttachments.MoveFirst()
            While rsAttachments.EOF = False
                strFilename = rsAttachments.Fields("FileName").Value
                ' This uses the same backslash-stripping loop as Page_Load, so list items hold
                ' bare names.
                intIndex = 1
                Do While intIndex <> 0
                    intIndex = InStr(strFilename, "\")
                    strFilename = Mid(strFilename, intIndex + 1)
                Loop
                KBAttachments.Items.Add(strFilename)
                rsAttachments.MoveNext()
            End While
            rsAttachments.Close()
            objEasy2 = Nothing
        End If

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window by emitting script that calls
    ''' window.open on its web URL.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim strPath As String

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'User must select an attachment
        If IsNothing(KBAttachments.SelectedItem) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        strPath = Session("AttachmentSelected")
        ' The URL is built from the web root, the entry folder, and the selected name. For
        ' example, "/att", entry 42 and "x.pdf" give "/att/k42/x.pdf".
        strPath = Session("AttachmentURL") & "/k" & Session("RecordLockKBID") & "/" & KBAttachments.SelectedItem.Value
        ' The value is placed inside a single-quoted JavaScript string. Backslashes are doubled
        ' first, then apostrophes are escaped, for example "O'Neil.doc" becomes "O\'Neil.doc".
        ' Reversing the order would double the backslash just added before each apostrophe and end
        ' the string early.
        strPath = Replace(Replace(strPath, "\", "\\"), "'", "\'")
        ' Response.Write during the click handler puts the script ahead of the page's rendered
        ' markup in the output.
        Response.Write("<script language='JavaScript'>" & vbLf)
        Response.Write("window.open('" & strPath & "')" & vbLf)
        Response.Write("</script>" & vbLf)

    End Sub

    ''' <summary>
    ''' This is the first half of a two-step delete. It only switches the buttons into confirmation
    ''' mode and records which item was chosen. DeleteYes_Click does the actual removal.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click
        Dim strPath As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        strPath = Session("AttachmentSelected")

        'User must select an attachment
        If IsNothing(KBAttachments.SelectedItem) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The delete button is disabled and relabeled as the question, and Yes and No are enabled.
        ' These states survive the next postback through view state.
        DeleteAttachment.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

        'This is so we know which Attachment to delete
        Session.Remove("AttachmentSelected")
        ' The item's text, a bare file name, is saved here. DeleteYes_Click reads it back, because
        ' the list may no longer report the same selection on the confirming postback.
        Session.Add("AttachmentSelected", KBAttachments.SelectedItem.Text)

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes the database record first, then the file on disk, and then rebuilds the list from
    ''' the remaining records. When none remain, it deletes the entry's folder and restores the
    ''' buttons to normal mode.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        Dim strPath As String
        Dim intIndex As Integer
        Dim strSql As String
        Dim varKBID As Object
        Dim objEasy As Object
        Dim rsAttachments As ADODB.Recordset
        Dim strResult As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        rsAttachments = New ADODB.Recordset
        varKBID = Session("RecordLockKBID")
        ' GetFileName reduces the saved selection to a bare name before it is used in both the
        ' filter and the file path.
        strPath = Path.GetFileName(Session("AttachmentSelected"))

        'Remove the database reference first
        strSql = "EAModule = 'KnowledgeBase' And EAModuleID = " & varKBID & " and Filename = '" & Session("AttachmentUNC") & "\k" & Session("RecordLockKBID") & "\" & Replace(strPath, "'", "''") & "'"
        objEasy = CreateObject("EasyAccess.biz")
        strResult = objEasy.EADelete("Attachments", strSql, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasy = Nothing

        'Delete the physical file Attachment from the server
        System.IO.File.Delete(Session("AttachmentUNC") & "\k" & Session("RecordLockKBID") & "\" & strPath)

        'Update Attachment List
        KBAttachments.Items.Clear()
        objEasy = CreateObject("EasyAccess.biz")
        rsAttachments = objEasy.getAttachmentList(varKBID, "KnowledgeBase", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The EOF test lets an empty result fall straight through the loop, unlike the RecordCount
        ' test used in the other handlers.
        If Not rsAttachments.EOF Then rsAttachments.MoveFirst()
        While rsAttachments.EOF = False
            strPath = rsAttachments.Fields("FileName").Value
            intIndex = 1
            Do While intIndex <> 0
                intIndex = InStr(strPath, "\")
                strPath = Mid(strPath, intIndex + 1)
            Loop
            KBAttachments.Items.Add(strPath)
            rsAttachments.MoveNext()
        End While
        rsAttachments.Close()
        objEasy = Nothing
        ' Directory.Delete without the recursive flag raises an error if the folder still holds
        ' any file. With trapping on, that error lands in the handler below.
        If KBAttachments.Items.Count = 0 Then System.IO.Directory.Delete(Session("AttachmentUNC") & "\k" & Session("RecordLockKBID"))
        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

ErrorHandler:
        ' The label is also reached on normal completion, when Err.Number is 0. Any trapped
        ' failure shows the select-an-attachment message, and the buttons stay in confirmation
        ' mode.
        If Err.Number <> 0 Then
            'Error deleting Attachment
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Cancels the two-step delete by restoring the normal button state.
    ''' Session("AttachmentSelected") is left as it was.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        ' Unlike the other handlers, errors are ignored here whatever the tracing setting.
        On Error Resume Next

        'Security
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        DeleteAttachment.Text = Application.Item(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

    End Sub

    ''' <summary>
    ''' Returns the database clock from the business object. With trapping on, any failure returns
    ''' the web server's Now instead.
    ''' </summary>
    Function GetServerTime() As Date
        Dim objEasy As Object
        Dim varReply As Object

        'Get Server Time from SQL Server (using EasyAccess)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        objEasy = CreateObject("EasyAccess.biz")
        varReply = objEasy.GetServerTime
        objEasy = Nothing
        ' Assigning to the function name and then exiting skips the handler's Return Now on
        ' success.
        GetServerTime = varReply
        Exit Function

ErrorHandler:
        Return Now
    End Function

    ''' <summary>
    ''' LDAP users are looked up under the literal login type rather than their own ID, so every
    ''' LDAP agent shares one permission set, and likewise every LDAP contact. A trapped error
    ''' leaves the default False, which Page_Load treats as denied.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean

        'Function to retrieve the Permissions of a User for the Specified type of 
        'Permission (Read, Write, Create, etc) and the requested EA Module.
        '
        Dim objEasy As Object
        Dim varReply As Object


        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Convert the Login Type to AgentID for the Session User if they're an LDAP-user
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        'Get Permissions from SQL Server (using EasyAccess)
        objEasy = CreateObject("EasyAccess.biz")
        varReply = objEasy.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEasy = Nothing
        ' The untyped reply is converted to Boolean on assignment.
        CheckPermissions = varReply

ErrorHandler:
    End Function


    Function SetLoginView()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "Contact" Then
        End If

ErrorHandler:
    End Function

    ''' <summary>
    ''' Abandon discards the whole session, including any record locks held in it, before the user
    ''' is sent to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Looks up the user's Status in Agents, and if no agent row exists, in LDAPLogin. A missing
    ''' row or a status of "Logged Out" gives False, and any other status gives True. A trapped
    ''' error returns the default False.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        Dim strLoginID As String
        Dim rs As ADODB.Recordset
        Dim objEasy As Object

        'See if the User is still Logged In or if they're Logged Off
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Apostrophes are doubled because the ID is placed inside a quoted filter string.
        strLoginID = Replace(Session("LoginID"), "'", "''")
        objEasy = CreateObject("EasyAccess.biz")
        rs = objEasy.EAGet("Agents", "Status", "AgentID ='" & strLoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.EOF Then
            'Check the LDAP Database
            StillLoggedIn = False
            rs.Close()
            objEasy = Nothing


            objEasy = CreateObject("EasyAccess.biz")
            rs = objEasy.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & strLoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF Then
                'LDAPLogin Resolution
                StillLoggedIn = False
            ElseIf Not IsDBNull(rs("Status").Value) AndAlso rs("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If

        Else
            rs.MoveFirst()
            If IsDBNull(rs("Status").Value) Then
                StillLoggedIn = False
            ElseIf rs("Status").Value = "Logged Out" Then
                StillLoggedIn = False
            Else
                StillLoggedIn = True
            End If
        End If
        ' Closes whichever recordset was assigned last, which is the LDAP one when the agent
        ' lookup found nothing.
        rs.Close()
        objEasy = Nothing

        'See if Agent has logged out of EA

ErrorHandler:
    End Function


    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        ' Only "Contact" goes to the contact profile page. LDAP contacts go to ChangeProfile.aspx.
        If Session("LoginType") = "Contact" Then
            Response.Redirect("ChangeContactProfile.aspx")
        Else
            Response.Redirect("ChangeProfile.aspx")
        End If
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("ChangePassword.aspx")

ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets OpenIncidentRedirect to "True" and drops any saved grid page before sending the user to
    ''' the search page that matches their login type.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Sets Priority1Redirect to "True" and OpenIncidentRedirect to "False", and drops any saved
    ''' grid page, before redirecting by login type.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("SearchDatagridPage")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ContactSearch.aspx")
        Else
            Response.Redirect("Search.aspx")
        End If

ErrorHandler:
    End Sub
    ''' <summary>
    ''' Flags a new incident in the session. Contacts of either kind get the service request page,
    ''' and everyone else gets the incident page.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        ' The destination comes entirely from the session, set elsewhere for each user.
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click
        Response.Redirect("KnowledgebaseResolution.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("KnowledgebaseAssociations.aspx")
    End Sub
    Private Sub KeywordsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeywordsButton.Click
        Response.Redirect("KnowledgebaseKeywords.aspx")
    End Sub

    Private Sub Knowledgebase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Knowledgebase.Click
        Response.Redirect("Knowledgebase.aspx")
    End Sub

    ''' <summary>
    ''' Uses the same destination rule as StartNewIncident_Click, returning to the page that holds
    ''' the locked incident.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect("ServiceRequest.aspx")
        Else
            Response.Redirect("Incident.aspx")
        End If
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        ' Contacts of either kind go to their console page from the session. Everyone else goes to
        ' the incident console.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage")) Else Response.Redirect("IncidentConsole.aspx")
    End Sub


    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub


    ''' <summary>
    ''' Streams the selected file from its physical path as a download, writes an audit row when
    ''' auditing is on, and then ends the response so no page markup follows the file bytes.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")

        'User must select an attachment
        If IsNothing(KBAttachments.SelectedItem) = True Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim templatepath1 As String
        Dim templatepath2 As Object

        templatepath1 = Session("AttachmentURL") & "/k" & Session("RecordLockKBID") & "/" & KBAttachments.SelectedItem.Text
        ' The physical path mixes separators, for example "D:\Att/k42/x.pdf". Windows file APIs
        ' accept either separator.
        templatepath2 = Session("AttachmentUNC") & "/k" & Session("RecordLockKBID") & "/" & Path.GetFileName(KBAttachments.SelectedItem.Text)

        If UCase(Right(KBAttachments.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & KBAttachments.SelectedItem.Text & """")


        Dim sFilename As String = Path.GetFileName(templatepath1)
        ' Clearing removes the headers and any buffered output, so the download carries only the
        ' headers set next and the file bytes.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        ' The test looks at the last four characters. "page.html" gives "HTML" and is sent as
        ' text/plain, while "page.htm" gives ".HTM" and is sent as application/octet-stream.
        If UCase(Right(KBAttachments.SelectedItem.Text, 4)) = "HTML" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "application/octet-stream"
        End If
        ' The list item's name becomes the suggested save-as name in the browser.
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & KBAttachments.SelectedItem.Text & """")
        Response.Flush()
        ' WriteFile reads from the physical UNC location, not the web URL.
        Response.WriteFile(templatepath2) 'Use UNC path to get physical location
        Response.Flush()
        ' SuppressContent stops the page's own rendered markup from being appended after the file.
        Response.SuppressContent = True

        ' The audit row is saved only when auditing is "Enabled", after the file has already been
        ' streamed.
        If Session("Auditing") = "Enabled" Then

            ' Each filled slot is a "Column = value" string. Only the first eight slots are used.
            Dim strAudit(255) As Object
            Dim varReply As Object
            Dim objEasy As Object

            'Form the Audit record
            strAudit(0) = "ID = " & Session("RecordLockKBID")
            strAudit(1) = "AuditField = 'Knowledgebase Attachment'"
            strAudit(2) = "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'"
            strAudit(3) = "Action = 'Save Attachment to Disk'"
            strAudit(4) = "EAModule = 'Incident'"
            Dim dtNow As Date = Now()
            ' The timestamp is built from its parts with no zero padding, so a month of 3 and a
            ' minute of 7 appear as "3" and "7".
            strAudit(5) = "AuditDate = '" & Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow) & "'"
            ' The physical path of the downloaded file is recorded as the before value, with an
            ' empty after value.
            strAudit(6) = "BeforeValue = '" & templatepath2 & "'"
            strAudit(7) = "AfterValue = ''"

            'Save the record
            objEasy = CreateObject("EasyAccess.biz")
            varReply = objEasy.EASave("Audit", "AuditID", strAudit, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objEasy = Nothing

        End If
        ' Response.End stops the request here, so nothing else runs for this page.
        Response.End()

ErrorHandler:
        ' The message is set only when an error was trapped. Once SuppressContent is on, the page
        ' output that would carry it is not sent.
        If Err.Number <> 0 Then
            'Error saving Attachment
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attachment to Save to Disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

End Class
