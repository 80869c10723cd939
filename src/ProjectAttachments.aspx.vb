Imports System.IO
Imports System.Drawing
Public Class ProjectAttachments
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        Dim myADODBConnection As Object
        Dim rs As ADODB.Recordset
        Dim AttachmentFileName As String
        Dim i As Integer
        Dim ProjectID

        ' Errors jump to EndActivities and the load ends quietly. When Session("Tracing") is
        ' "False", the next line turns that handler off so errors are raised instead. The other
        ' handlers use the same pattern.
        On Error GoTo EndActivities

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        ' Contact logins, direct or through LDAP, may not use this page and are sent to their
        ' console page.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' A missing or zero LCID leaves the request's locale alone. Any other value is copied to
        ' Session.LCID, which changes how dates and numbers are formatted for the rest of the
        ' request.
        If IsNothing(Session("LCID")) = False Then
            If Not Session("LCID") = 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        rs = New ADODB.Recordset

        ' Application("Item") lookup keys are the language name, a space, then the English phrase,
        ' for example "English Attachments for Project". The project name is appended
        ' untranslated.
        AttachmentLabel.Text = Application("Item")(Session("Language") & " Attachments for Project") & " " & Session("ProjectName")

        ' Tooltips and translated captions are set only on the first load. On postbacks the
        ' controls keep them through view state. English users skip translation because the
        ' designer captions are already English.
        If Me.Page.IsPostBack = False Then
            LoadToolTips()
        End If

        ' Translate must run before the count block below. It writes plain captions such as
        ' "Worklogs" into the same links, and the count block then overwrites them when the
        ' project has matching records.
        If Not Session("Language") = "English" And Not Me.Page.IsPostBack Then
            Translate()
        End If

        ' Only the record-lock ID identifies the project. If it is absent, ProjectID stays an
        ' empty Object and the check below stops the load.
        If IsNothing(Session("RecordLockProjectID")) = False Then
            ProjectID = Session("RecordLockProjectID")
        End If

        If IsNothing(ProjectID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You are not currently updating a Project. Please go to the the Project Search tab to update a Project, or the Project page to create a new one.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' An ID of -1 is treated as an expired-license marker rather than a real project, so
        ' nothing is loaded and the license message is shown.
        If ProjectID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Your current server license has expired. Please contact BeldaLia Business Solutions at 888-337-7720 or 905-729-3459, or visit our web site at http://www.BeldaLia.biz .") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The list is filled only on the first load. On postbacks its items come back through view
        ' state, and the add and delete handlers refill it themselves after changing attachments.
        If Not (ProjectID Is Nothing) And (Me.Page.IsPostBack = False) Then
            AttachmentList.Items.Clear()
            myADODBConnection = CreateObject("BeldaLia.biz")
            ' The arguments are the project ID and the module name "Project", followed by the
            ' login type, login ID and session ID. Every business-object call on this page passes
            ' those last three.
            rs = myADODBConnection.getAttachmentList(ProjectID, "Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.RecordCount = 0 Then
                rs.Close()
                myADODBConnection = Nothing
            Else
                ' MoveFirst is called only when the recordset is not already past its end.
                If rs.EOF = False Then
                    rs.MoveFirst()
                End If
                While rs.EOF = False
                    AttachmentFileName = rs.Fields("FileName").Value
                    ' This loop strips everything up to the last backslash, cutting through the
                    ' first backslash on each pass. For "C:\Docs\plan.doc", InStr gives 3, leaving
                    ' "Docs\plan.doc", then 5, leaving "plan.doc", then 0. Mid$ from position 1
                    ' keeps "plan.doc" and the loop ends. A name with no backslash passes through
                    ' once unchanged.
                    i = 1
                    While i
                        i = InStr(AttachmentFileName, "\")
                        AttachmentFileName = Mid$(AttachmentFileName, i + 1)
                    End While
                    AttachmentList.Items.Add(AttachmentFileName)
                    rs.MoveNext()
                End While
                rs.Close()
                myADODBConnection = Nothing
            End If
        End If

        ' Counts are gathered only for a numeric project ID, because the ID is joined straight
        ' into each filter string below. A non-numeric value leaves every link with its designer
        ' or translated caption.
        If IsNothing(Session("RecordLockProjectID")) = False AndAlso IsNumeric(Session("RecordLockProjectID")) Then
            Dim WorklogDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            ' EAGet returns a DataSet whose first table holds the matching rows, and only its row
            ' count is used. Each of the six queries creates its own business object and drops it
            ' afterwards.
            WorklogDS = myADODBConnection.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' Zero rows leaves the link untouched. Otherwise the link turns bold dark blue and
            ' shows the count with a singular or plural noun: 1 row gives "1  Worklog" and 3 rows
            ' give "3  Worklogs". The five blocks after this one follow the same rule.
            If WorklogDS.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Color.DarkBlue
                Worklog.Font.Bold = True
                If WorklogDS.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = WorklogDS.Tables(0).Rows.Count & "  Worklog"
                Else
                    Worklog.Text = WorklogDS.Tables(0).Rows.Count & "  Worklogs"
                End If
            End If
            WorklogDS.Dispose()
            myADODBConnection = Nothing

            Dim ResourceDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            ResourceDS = myADODBConnection.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ResourceDS.Tables(0).Rows.Count > 0 Then
                Resources.ForeColor = Color.DarkBlue
                Resources.Font.Bold = True
                If ResourceDS.Tables(0).Rows.Count = 1 Then
                    Resources.Text = ResourceDS.Tables(0).Rows.Count & "  Resource"
                Else
                    Resources.Text = ResourceDS.Tables(0).Rows.Count & "  Resources"
                End If
            End If
            ResourceDS.Dispose()
            myADODBConnection = Nothing

            Dim PhaseDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            PhaseDS = myADODBConnection.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If PhaseDS.Tables(0).Rows.Count > 0 Then
                Phases.ForeColor = Color.DarkBlue
                Phases.Font.Bold = True
                If PhaseDS.Tables(0).Rows.Count = 1 Then

                    Phases.Text = PhaseDS.Tables(0).Rows.Count & "  Phase"
                Else
                    Phases.Text = PhaseDS.Tables(0).Rows.Count & "  Phases"
                End If
            End If
            PhaseDS.Dispose()
            myADODBConnection = Nothing

            Dim ItemDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            ItemDS = myADODBConnection.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If ItemDS.Tables(0).Rows.Count > 0 Then
                Items.ForeColor = Color.DarkBlue
                Items.Font.Bold = True
                If ItemDS.Tables(0).Rows.Count = 1 Then
                    Items.Text = ItemDS.Tables(0).Rows.Count & "  Item"
                Else
                    Items.Text = ItemDS.Tables(0).Rows.Count & "  Items"
                End If
            End If
            ItemDS.Dispose()
            myADODBConnection = Nothing

            Dim AttachmentDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            ' Attachment records are keyed by module name and module ID together, so the filter
            ' needs both EAModule = 'Project' and the project ID.
            AttachmentDS = myADODBConnection.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If AttachmentDS.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If AttachmentDS.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = AttachmentDS.Tables(0).Rows.Count & "  Attachment"
                Else
                    Attachments.Text = AttachmentDS.Tables(0).Rows.Count & "  Attachments"
                End If
            End If
            AttachmentDS.Dispose()
            myADODBConnection = Nothing

            Dim AssociationDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            ' An association counts whether this project is on either side of it, hence the two
            ' OR'd conditions. With ID 42 the filter reads "(EAModule = 'Project' and EAModuleID =
            ' 42) or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = 42)".
            AssociationDS = myADODBConnection.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If AssociationDS.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If AssociationDS.Tables(0).Rows.Count = 1 Then
                    Associations.Text = AssociationDS.Tables(0).Rows.Count & "  Association"
                Else
                    Associations.Text = AssociationDS.Tables(0).Rows.Count & "  Associations"
                End If
            End If
            AssociationDS.Dispose()
            myADODBConnection = Nothing

            Dim DependenciesDS As New DataSet
            myADODBConnection = CreateObject("BizClass.NET")
            ' Only dependencies owned by this project are counted. Unlike the association query,
            ' this filter has no reverse side.
            DependenciesDS = myADODBConnection.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If DependenciesDS.Tables(0).Rows.Count > 0 Then
                Dependencies.ForeColor = Color.DarkBlue
                Dependencies.Font.Bold = True
                If DependenciesDS.Tables(0).Rows.Count = 1 Then
                    Dependencies.Text = DependenciesDS.Tables(0).Rows.Count & "  Dependency"
                Else
                    Dependencies.Text = DependenciesDS.Tables(0).Rows.Count & "  Dependencies"
                End If
            End If
            DependenciesDS.Dispose()
            myADODBConnection = Nothing
        End If

EndActivities:

    End Sub

    ''' <summary>
    ''' Replaces the designer captions with the Application("Item") entries for Session("Language").
    ''' It is called only on the first load for non-English users. Captions it sets on the count
    ''' links are overwritten by Page_Load when records exist.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        Project.Text = Application("Item")(Session("Language") & " Project")
        Resources.Text = Application("Item")(Session("Language") & " Resources")
        Phases.Text = Application("Item")(Session("Language") & " Phases")
        Items.Text = Application("Item")(Session("Language") & " Items")
        Attachments.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Dependencies.Text = Application("Item")(Session("Language") & " Dependencies")
        Worklog.Text = Application("Item")(Session("Language") & " Worklogs")
        Tracking.Text = Application("Item")(Session("Language") & " Tracking")

        SaveToDisk.Text = Application("Item")(Session("Language") & " Save Attachment To Disk")
        AddAttachment.Text = Application("Item")(Session("Language") & " Add Attachment")
        ShowAttachment.Text = Application("Item")(Session("Language") & " Show Attachment")
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteNo.Text = Application("Item")(Session("Language") & " No")
        DeleteYes.Text = Application("Item")(Session("Language") & " Yes")

        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        ProjectConsole.Text = Application("Item")(Session("Language") & " Project Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")

        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        Logout.Text = Application("Item")(Session("Language") & " Logout")

        LinkButton2.Text = Application("Item")(Session("Language") & " My Open Projects")
    End Sub

    ''' <summary>
    ''' These tooltips stay in English because they are not passed through Application("Item").
    ''' </summary>
    Private Sub LoadToolTips()
        DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
        DeleteNo.ToolTip = "Click here to not delete the current Attachment"
        AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
        DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
        ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
    End Sub

    ''' <summary>
    ''' Uploads the chosen file into the project's folder on the attachment share, records it
    ''' through the business object, then reloads the list. The checks run in this order: Modify
    ''' permission, live session, a project being edited, a file chosen, a plain and allowed file
    ''' name, and no existing file of that name. Failing any one shows a message and stops before
    ''' anything is written.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAttachment.Click
        Dim ReturnString As String
        Dim bizObject As Object
        Dim rs As ADODB.Recordset
        Dim AttachmentFilename As String
        Dim PathName As String
        Dim myBizClass As bizClass
        Dim DestinationFile As String
        Dim ProjectID
        Dim myPhysicalApplicationPath As String

        On Error GoTo EndActivities

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        myBizClass = New bizClass

        ' Single quotes in the login ID are doubled before it is passed on, as a SQL string
        ' literal requires.
        If myBizClass.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            myBizClass = Nothing
            Exit Sub
        End If
        myBizClass = Nothing

        ' A missing Session("LoggedIn") means the session has timed out. Response.Redirect ends
        ' this request, so nothing below runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ProjectID = Session("RecordLockProjectID")

        ' Without a record-lock ID there is no project folder or record to attach the file to.
        If ProjectID Is Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You must be updating a Project to save an Attachment. Please save this Project first.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        rs = New ADODB.Recordset

        ' PostedFile.FileName is the name as the browser sent it, which may be a full client path.
        ' The loop below reduces it to the part after the last backslash.
        DestinationFile = FileInput.PostedFile.FileName

        AttachmentFilename = DestinationFile
        PathName = 1
        While PathName
            PathName = InStr(AttachmentFilename, "\")
            AttachmentFilename = Mid$(AttachmentFilename, PathName + 1)
        End While

        ' Names that cannot be a single file name, such as "..", are refused before the name is
        ' joined into a server path.
        If Not IsPlainFileName(AttachmentFilename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select a file to attach by clicking the Browse button.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' The message for a blocked file type is shown in English only, since it is not looked up
        ' in Application("Item").
        If IsBlockedAttachment(AttachmentFilename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        myPhysicalApplicationPath = Server.MapPath(".")
        ' With ProjectID 42 and "plan.doc" this gives "<AttachmentUNC>\Project42\plan.doc". The
        ' delete and save handlers rebuild the same shape, so all three must keep the same folder
        ' layout.
        DestinationFile = Session("AttachmentUNC") & "\Project" & ProjectID & "\" & AttachmentFilename

        ' An existing file of the same name is never overwritten; the user must delete the old one
        ' first.
        If System.IO.File.Exists(DestinationFile) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " A file by this name is already attached to the Project. Delete the original before adding this new file of the same name.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The project's folder is created when its first attachment arrives.
        If System.IO.Directory.Exists(Session("AttachmentUNC") & "\Project" & ProjectID) = False Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Project" & ProjectID)
        End If

        ' The file is written to disk first. The record below then stores the full server path
        ' just written.
        FileInput.PostedFile.SaveAs(DestinationFile)

        ' The array slots hold: 0 the module name, 1 the project ID, 2 the full server path with
        ' quotes doubled, 3 the attach time, 4 the size in bytes. DeleteYes_Click later matches
        ' the path from slot 2 against the record's FileName.
        Dim EAParameterArray(5)
        EAParameterArray(0) = "Project"
        EAParameterArray(1) = Session("RecordLockProjectID")
        EAParameterArray(2) = Replace(DestinationFile, "'", "''")
        ' When Session("ServerTime") is "Enabled", the time comes from the business object's clock
        ' through GetServerTime. Otherwise the web server's local Now is used.
        If Session("ServerTime") = "Enabled" Then
            EAParameterArray(3) = GetServerTime()
        Else
            EAParameterArray(3) = Now
        End If
        EAParameterArray(4) = FileInput.PostedFile.ContentLength
        bizObject = CreateObject("BeldaLia.biz")
        ReturnString = bizObject.saveAttachment(EAParameterArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' The list is reloaded from the business object rather than just appending the new name,
        ' so it reflects every stored record. An empty result leaves the list cleared.
        AttachmentList.Items.Clear()
        bizObject = CreateObject("BeldaLia.biz")
        rs = bizObject.getAttachmentList(ProjectID, "Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.RecordCount = 0 Then
            rs.Close()
            bizObject = Nothing
            Exit Sub
        Else
            rs.MoveFirst()
            While rs.EOF = False
                AttachmentFilename = rs.Fields("FileName").Value
                PathName = 1
                While PathName
                    PathName = InStr(AttachmentFilename, "\")
                    AttachmentFilename = Mid$(AttachmentFilename, PathName + 1)
                End While
                Me.AttachmentList.Items.Add(AttachmentFilename)
                rs.MoveNext()
            End While
            rs.Close()
            bizObject = Nothing
        End If

EndActivities:

    End Sub

    ''' <summary>
    ''' Opens the selected attachment in a new browser window through its web URL under
    ''' Session("AttachmentURL"), using script written directly into the response.
    ''' </summary>
    Private Sub ShowAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click
        Dim AttachmentPath As String

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        If IsNothing(Me.AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to display.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' A timed-out session is abandoned before the redirect to the login page.
        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        AttachmentPath = Session("AttachmentURL") & "/Project" & Session("RecordLockProjectID") & "/" & Me.AttachmentList.SelectedItem.Text
        ' The path goes inside a single-quoted JavaScript string, so backslashes are doubled first
        ' and single quotes escaped second. Reversing the order would double the backslash that
        ' escapes each quote. For example, "O'Neil.doc" becomes "O\'Neil.doc".
        AttachmentPath = Replace(Replace(AttachmentPath, "\", "\\"), "'", "\'")
        Response.Write("<script language='JavaScript'>" & vbLf)
        ' Each "<" becomes \x3C, so a name containing "</script>" cannot close the script block
        ' early.
        Response.Write("window.open('" & Replace(AttachmentPath, "<", "\x3C") & "')" & vbLf)
        Response.Write("</script>" & vbLf)

    End Sub

    ''' <summary>
    ''' This is the first half of a two-step delete, and nothing is removed here. It switches the
    ''' button text to "Are you sure?", disables the button, and enables Yes and No. DeleteYes_Click
    ''' or DeleteNo_Click then restores the normal state.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(Me.AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        DeleteAttachment.Text = Application("Item")(Session("Language") & " Are you sure?")
        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True

    End Sub

    ''' <summary>
    ''' Cancels the confirmation by restoring the button text and enabled states that
    ''' DeleteAttachment_Click changed. Errors are ignored, so each restoring step is attempted even
    ''' if one fails.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNo.Click

        On Error Resume Next

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

    End Sub

    ''' <summary>
    ''' Removes the selected attachment's record, then its file, then reloads the list and restores
    ''' the delete buttons. Like an add, it needs Modify permission on Projects.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        Dim PathName As String
        Dim rs As New ADODB.Recordset
        Dim EAWhereClause As String
        Dim ReturnString As String
        Dim ProjectID As String
        Dim bizObject As Object
        Dim AttachmentFilename As String

        On Error GoTo EndActivities

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim myBizClass As bizClass = New bizClass
        If myBizClass.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            myBizClass = Nothing
            Exit Sub
        End If
        myBizClass = Nothing

        ProjectID = Session("RecordLockProjectID")

        ' A name that is not a plain file name ends the delete silently: no message is shown and
        ' Yes and No stay enabled.
        If Not IsPlainFileName(Me.AttachmentList.SelectedItem.Text) Then
            Exit Sub
        End If

        ' FileName is matched against the full server path, built the same way AddAttachment_Click
        ' stored it. Quotes are doubled so the SQL literal matches a name that contains them. With
        ' ID 42 and "plan.doc" the clause reads "EAModule = 'Project' And EAModuleID = 42 and
        ' FileName = '<AttachmentUNC>\Project42\plan.doc'".
        EAWhereClause = "EAModule = 'Project' And EAModuleID = " & ProjectID & " and FileName = '" & Session("AttachmentUNC") & "\Project" & Session("RecordLockProjectID") & "\" & Replace(Me.AttachmentList.SelectedItem.Text, "'", "''") & "'"

        bizObject = CreateObject("BeldaLia.biz")
        ReturnString = bizObject.EADelete("Attachments", EAWhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' The file is deleted only after its record has been removed.
        System.IO.File.Delete(Session("AttachmentUNC") & "\Project" & Session("RecordLockProjectID") & "\" & Me.AttachmentList.SelectedItem.Text)

        AttachmentList.Items.Clear()
        bizObject = CreateObject("BeldaLia.biz")
        rs = bizObject.getAttachmentList(ProjectID, "Project", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If rs.RecordCount = 0 Then
            rs.Close()
            bizObject = Nothing
        Else
            If rs.EOF = False Then
                rs.MoveFirst()
            End If
            While rs.EOF = False
                AttachmentFilename = rs.Fields("FileName").Value
                PathName = 1
                While PathName
                    PathName = InStr(AttachmentFilename, "\")
                    AttachmentFilename = Mid$(AttachmentFilename, PathName + 1)
                End While
                Me.AttachmentList.Items.Add(AttachmentFilename)
                rs.MoveNext()
            End While
            rs.Close()
            bizObject = Nothing
        End If

        ' The buttons return to their normal state only when every step above has completed.
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

EndActivities:

    End Sub

    ''' <summary>
    ''' Returns True only for a non-empty name that has no character invalid in file names, is not
    ''' "." or "..", and has no directory part, so Path.GetFileName returns it unchanged. "plan.doc"
    ''' passes, while "", ".." and "sub\plan.doc" fail.
    ''' </summary>
    Private Function IsPlainFileName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
            Return False
        End If
        Return name <> "." AndAlso name <> ".." AndAlso name = Path.GetFileName(name)
    End Function

    ''' <summary>
    ''' Ends the whole session, then sends the user to the plain login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        On Error GoTo EndActivities

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        Session.Abandon()
        Response.Redirect("Login.aspx")
EndActivities:

    End Sub

    ''' <summary>
    ''' Returns the business object's clock. If that call fails while the handler is active, control
    ''' reaches EndActivities and the web server's Now is returned instead.
    ''' </summary>
    Public Function GetServerTime() As DateTime
        Dim bizObject As Object

        On Error GoTo EndActivities

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        bizObject = CreateObject("BeldaLia.biz")
        GetServerTime = bizObject.GetServerTime()
        bizObject = Nothing
        Exit Function

EndActivities:
        Return Now

    End Function

    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("Incident.aspx?IncidentID=" & Session("RecordLockProjectID"))
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))
    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        Response.Redirect("ProjectWorklog.aspx")
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        Response.Redirect("ProjectAssociations.aspx")
    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    ''' <summary>
    ''' Asks the business object whether the agent holds the given permission on a module. For LDAP
    ''' logins the agent ID is replaced by the login type itself, so every LDAP agent is checked as
    ''' "LDAP-Agent" and every LDAP contact as "LDAP-Contact". If the call fails while the handler
    ''' is active, the function returns its default of False, so an error counts as no permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        Dim bizObject As Object

        On Error GoTo EndActivities

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        bizObject = CreateObject("BeldaLia.biz")
        CheckPermissions = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

EndActivities:
    End Function

    ''' <summary>
    ''' Requires Read permission on Incidents, then sets StartNewIncident to "True" for the incident
    ''' page before redirecting there.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    ''' <summary>
    ''' After the same Read check, it sets Priority1Redirect to "True" and OpenIncidentRedirect to
    ''' "False" before opening the search page.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")  'This assures the Open and Priority 1 Incident Lists are not clobbered by this
        Response.Redirect("Search.aspx")
    End Sub

    ''' <summary>
    ''' Sets OpenProjectRedirect and removes any saved ProjectSearchDatagridPage before opening
    ''' project search.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    ''' <summary>
    ''' Copies the current incident's product, version, platform and database into knowledge-base
    ''' search tiers 1 to 4. Each tier is removed first, so a missing source value leaves that tier
    ''' empty rather than keeping a value from an earlier search.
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
    ''' Sends the selected attachment to the browser as a download, reading it straight from the
    ''' file share rather than through its web URL.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        Dim strFile As String

        If Session("Tracing") = "False" Then
            On Error GoTo 0
        End If

        If IsNothing(Me.AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to save to disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Session("LoggedIn") Is Nothing Then
            Session.Abandon()
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim URL As String

        ' The name is joined into a server path below, so anything with a directory part, or ".."
        ' itself, is refused first.
        If Not IsPlainFileName(Me.AttachmentList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to save to disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        URL = Session("AttachmentURL") & "/Project" & Session("RecordLockProjectID") & "/" & Me.AttachmentList.SelectedItem.Text
        ' This path uses forward slashes, which Windows file APIs accept in place of backslashes.
        strFile = Session("AttachmentUNC") & "/Project" & Session("RecordLockProjectID") & "/" & Me.AttachmentList.SelectedItem.Text

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & Me.AttachmentList.SelectedItem.Text & """")
        Dim strFileName As String = Path.GetFileName(URL)

        ' Clears any buffered headers and content, then sets octet-stream and an attachment
        ' Content-Disposition carrying the bare file name, so the browser saves the file instead
        ' of showing a page. Response.End then stops the request so no page markup follows the
        ' file.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & Me.AttachmentList.SelectedItem.Text & """")
        Response.Flush()
        Response.WriteFile(strFile)
        Response.End()

EndActivities:

        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application("Item")(Session("Language") & " Please select an Attachment to save to disk.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If

    End Sub

    Private Sub Project_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Project.Click
        Response.Redirect("Project.aspx")
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        Response.Redirect("ProjectResources.aspx")
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        Response.Redirect("ProjectPhases.aspx")
    End Sub

    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectItems.aspx")
    End Sub

    Private Sub Costs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("ProjectCosts.aspx")
    End Sub

    Private Sub ProjectConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectConsole.Click
        Response.Redirect("ProjectConsole.aspx")
    End Sub

    Private Sub Dependencies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dependencies.Click
        Response.Redirect("ProjectDependencies.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Tracking_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tracking.Click
        Response.Redirect("ProjectTracking.aspx")
    End Sub
End Class
