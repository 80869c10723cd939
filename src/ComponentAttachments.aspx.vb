Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports ADODB

''' <summary>
''' Manages the file attachments of the component whose ID is held in
''' Session("RecordLockComponentID"), listing, uploading, deleting, downloading and opening them.
''' Page_Load fills the list box on first load, and each action handler that changes the set of
''' files rebuilds it from the COM business object's getAttachmentList. Files live under
''' Session("AttachmentUNC") in a "Component&lt;ID&gt;" folder, with a matching database row that
''' stores the full path. Every user-supplied name goes through CheckAttachmentPath before a path is
''' built from it. Delete takes two clicks: DeleteAttachment enables DeleteYes and DeleteNo, and
''' either of those restores the original state.
''' </summary>
Public Class ComponentAttachments
    Inherits System.Web.UI.Page

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        Dim ComponentID

        ' Errors are trapped only when tracing is "False"; otherwise exceptions propagate
        ' normally. This handler's label is empty, so a trapped error here just ends the load with
        ' no message.
        If Session("Tracing") = "False" Then On Error GoTo Show_error

		' Contact logins may not use this page and are sent back to their console; Redirect ends
		' the request here.
		If Session("LoginType") = "Contact" or  Session("LoginType") = "LDAP-Contact" then
			Response.Redirect(Session("ConsolePage"))

		End If


        ErrorMessage.Text = ""

        If Not IsNothing(Session("CurrentComponent")) Then
            ' Labels come from the Application("Item") lookup keyed by language plus English text,
            ' e.g. "French Attachments for Component", followed by the component ID.
            AttachmentLabel.Text = Application("Item")(Session("Language") & " Attachments for Component") & " " & Session("CurrentComponent")
        Else
            AttachmentLabel.Text = Application("Item")(Session("Language") & " Component Attachments")
        End If


        ' A stored LCID of "0" is skipped, which leaves the session's culture unchanged; any other
        ' value sets the culture used for dates and numbers.
        If Not IsNothing(Session("LCID")) Then
			If Session("LCID") <> "0" then
            	Session.LCID = Session("LCID")		
			End if
        End If

        Dim RS As Recordset = New Recordset

        If Not Page.IsPostBack Then
            LoadToolTips()
        End If


        ' Translate runs after the label above is set and writes AttachmentLabel again, so on a
        ' first non-English load its text is the one shown.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If

        ' The record-lock ID is the only source of the component being edited; without it,
        ' ComponentID stays unassigned and the first branch below fires.
        If Not IsNothing(Session("RecordLockComponentID")) Then
            ComponentID = Session("RecordLockComponentID")
        End If

        If ComponentID = Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " You are not currently updating a Component. Please go to the Search page to update a Component, or to the Component page to create a new one.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf ComponentID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Your current license has expired. Please contact BeldaLia Business Solutions Inc. at 888-337-7720 or 905-729-3459 or visit our web site at http://www.BeldaLia.biz .") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The list is filled only on the first request; on postbacks the list box keeps its items
        ' through view state, and the add and delete handlers rebuild it themselves.
        If ComponentID <> Nothing And Not Page.IsPostBack Then
            Dim X, XX

			
            AttachmentList.Items.Clear()
            'get a list of attachments from COM
            X = CreateObject("BeldaLia.biz")
            RS = X.getAttachmentList(ComponentID, "Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
            X = Nothing

            ' An empty result leaves the list box cleared and closes the recordset before leaving.
            If RS.RecordCount = 0 Then
                RS.Close()
                X = Nothing
                Exit Sub
            End If

            If Not RS.EOF Then RS.MoveFirst()


            Dim TheFileName As String
            Dim InString As Integer
            Dim CurrentChar As Integer

            ' Stored names are full paths, but only the bare file name is shown; the other
            ' handlers rebuild the full path from the folder plus this name.
            While Not RS.EOF
                TheFileName = RS.Fields.Item("FileName").Value
                InString = 1
                ' Strips one leading folder per pass. For "C:\Docs\a.txt": InStr finds 3, leaving
                ' "Docs\a.txt"; then 5, leaving "a.txt"; then 0, and Mid(x, 1) returns "a.txt"
                ' unchanged, which ends the loop.
                While InString <> 0
                    CurrentChar = InStr(TheFileName, "\")
                    InString = CurrentChar
                    TheFileName = Mid(TheFileName, CurrentChar + 1)
                End While
                'now fill in the list box
                AttachmentList.Items.Add(TheFileName)
                RS.MoveNext()
            End While
            RS.Close()
            X = Nothing
        End If
        Exit Sub

Show_error:

    End Sub

    ''' <summary>
    ''' Only English gets tooltips; other languages keep whatever the markup sets.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Language") = "English" Then
            DeleteYes.ToolTip = "Click here to confirm you want to delete the current Attachment"
            DeleteNo.ToolTip = "Click here to not delete the current Attachment"
            AddAttachment.ToolTip = "Click here to add the Attachment you have just chosen by clicking on the Browse button"
            DeleteAttachment.ToolTip = "Click here to Delete the current Attachment"
            ShowAttachment.ToolTip = "Click here to display or download the current Attachment"
            SearchButton.ToolTip = "Click here to search through Components"
            Asset.ToolTip = "Click here to create and view an Component"
            Components.ToolTip = "Click here to view Components for this Component"
            Attributes.ToolTip = "Click here to view Attributes for this Component"
            Finances.ToolTip = "Click here to view the Finances for this Component"
            Audit.ToolTip = "Click here to view the Audit log for this Component"
            Associations.ToolTip = "Click here to view the Associations for this Component"
        End If

    End Sub

    ''' <summary>
    ''' Each caption is looked up by language and English text, e.g. Language "French" reads the key
    ''' "French Search"; a missing key yields whatever the lookup returns for it.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application("Item")(Session("Language") & " Search")
        Components.Text = Application("Item")(Session("Language") & " Component")
        Asset.Text = Application("Item")(Session("Language") & " Asset")
        Attributes.Text = Application("Item")(Session("Language") & " Attributes")
        Finances.Text = Application("Item")(Session("Language") & " Finances")
        Attachments.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Audit.Text = Application("Item")(Session("Language") & " Audit")
        AttachmentLabel.Text = Application("Item")(Session("Language") & " Component Attachments")
        ShowAttachment.Text = Application("Item")(Session("Language") & " Show Attachment")
        SaveToDisk.Text = Application("Item")(Session("Language") & " Save Attachment To Disk")
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteNo.Text = Application("Item")(Session("Language") & " No")
        DeleteYes.Text = Application("Item")(Session("Language") & " Yes")
        AddAttachment.Text = Application("Item")(Session("Language") & " Add Attachment")

        CreateNewComponent.Text = Application("Item")(Session("Language") & " Create New Component")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        AssetConsole.Text = Application("Item")(Session("Language") & " Asset Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application("Item")(Session("Language") & " Create New Asset")
        Logout.Text = Application("Item")(Session("Language") & " Logout")

    End Sub

    ''' <summary>
    ''' Stores the posted file in the component's folder, records it through the business object,
    ''' then reloads the list.
    ''' </summary>
    Private Sub AddAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAttachment.Click

        Dim ComponentID
        Dim Status

        If Session("Tracing") = "False" Then On Error GoTo Show_error

        ' A missing LoggedIn value means the session expired; Redirect ends the request before any
        ' upload work.
        If Session("LoggedIn") = Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        ComponentID = Session("RecordLockComponentID")

        ' Uploads need a component that has already been saved, because the folder and database
        ' row are keyed by its ID.
        If ComponentID = Nothing Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " You must be updating a Component to save an Attachment. Please save this Component first.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The posted file name is empty when the user clicked Add without choosing a file.
        If FileInput.PostedFile.FileName = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select a file to attach by clicking on the Browse button.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim RS As Recordset = New Recordset
        Dim Destination As String
        Dim Reply As String
        Dim InString As Integer
        Dim Filename As String
        Dim CurrentChar As Integer
        Dim SitePath As String

        'just get the filename
        Destination = FileInput.PostedFile.FileName
        ' Browsers may send the full client path, so the same folder-stripping loop as in
        ' Page_Load reduces it to the bare name.
        Filename = Destination
        InString = 1
        While InString <> 0
            CurrentChar = InStr(Filename, "\")
            InString = CurrentChar
            Filename = Mid(Filename, CurrentChar + 1)
        End While

        ' Checked on the bare name before anything touches the disk.
        If IsBlockedAttachment(Filename) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""This type of file cannot be attached."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        SitePath = Server.MapPath(".")

        ' Throws UnauthorizedAccessException if the name resolves outside the component folder;
        ' with tracing off this lands in Show_error and is shown as a message box.
        CheckAttachmentPath(Session("AttachmentUNC") & "\Component" & ComponentID, Filename)
        Destination = Session("AttachmentUNC") & "\Component" & ComponentID & "\" & Filename

        ' Existing files are refused rather than overwritten, so each stored name maps to one file
        ' and one database row.
        If System.IO.File.Exists(Destination) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " A file by this name is already attached to the Component. Delete the original before adding this new file of the same name.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If



        ' The component's folder is created on its first upload.
        If Not System.IO.Directory.Exists(Session("AttachmentUNC") & "\Component" & ComponentID) Then
            System.IO.Directory.CreateDirectory(Session("AttachmentUNC") & "\Component" & ComponentID)

        End If

        ' The file is written before the database row is saved, and the row's path is this same
        ' Destination.
        FileInput.PostedFile.SaveAs(Destination)

        Dim X
        Dim XX
        Dim fldarray(5)

        ' Slots 0 to 4 carry module name, component ID, stored path, timestamp and size in bytes,
        ' in the order saveAttachment reads them.
        fldarray(0) = "Component"
        fldarray(1) = Session("RecordLockComponentID")
        ' Single quotes are doubled, so a name like "O'Brien.doc" is stored as "O''Brien.doc" in
        ' the SQL text the business object builds.
        fldarray(2) = Replace(Destination, "'", "''")
        ' With server time enabled, the business object's clock stamps the attachment;
        ' GetServerTime falls back to the web server's Now() on a trapped error.
        If Session("ServerTime") = "Enabled" Then
            fldarray(3) = GetServerTime()
        Else
            fldarray(3) = Now()
        End If

        fldarray(4) = FileInput.PostedFile.ContentLength
        
		X = CreateObject("BeldaLia.biz")
		Status = X.saveAttachment(fldarray, Session("LoginType"), Session("LoginID"), Session.SessionID)
        
		X = Nothing

        AttachmentList.Items.Clear()
        'get a list of attachments from COM

        XX = CreateObject("BeldaLia.biz")
        ' Reloading from the business object makes the list show the file just saved alongside the
        ' rest.
        RS = XX.getAttachmentList(ComponentID, "Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
        XX = Nothing

        If RS.RecordCount = 0 Then
            RS.Close()
            X = Nothing
            Exit Sub
        End If

        If Not RS.EOF Then RS.MoveFirst()

        Dim TheFileName As String


        While Not RS.EOF
            TheFileName = RS.Fields.Item("FileName").Value
            InString = 1
            While InString <> 0
                CurrentChar = InStr(TheFileName, "\")
                InString = CurrentChar
                TheFileName = Mid(TheFileName, CurrentChar + 1)
            End While
            'now fill in the list box
            AttachmentList.Items.Add(TheFileName)
            RS.MoveNext()
        End While
        RS.Close()
        X = Nothing
        Exit Sub

Show_error:
        ' Response.Redirect ends a request by raising ThreadAbortException, which is not shown as
        ' an error. Other messages have quotes doubled and CR/LF replaced with spaces, because a
        ' VBScript string literal cannot contain raw line breaks.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbExclamation, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' First step of the two-click delete; nothing is removed here, only the confirmation buttons
    ''' are switched on.
    ''' </summary>
    Private Sub DeleteAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteAttachment.Click

        'kills the currently selected attachment
        If Session("Tracing") = "False" Then On Error GoTo Show_error

        If Session("LoggedIn") = Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The button's caption becomes the confirmation question while DeleteYes and DeleteNo
        ' await the answer.
        DeleteAttachment.Text = Application("Item")(Session("Language") & " Are you sure?")

        DeleteAttachment.Enabled = False
        DeleteYes.Enabled = True
        DeleteNo.Enabled = True
        Exit Sub

Show_error:

    End Sub

    ''' <summary>
    ''' Cancels a pending delete by restoring the caption and button states set before
    ''' DeleteAttachment_Click.
    ''' </summary>
    Private Sub DeleteNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteNo.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error

        If Session("LoggedIn") = Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False
        Exit Sub

Show_error:

    End Sub

    ''' <summary>
    ''' Second step of the delete: removes the database row, then the file, then rebuilds the list
    ''' and resets the buttons.
    ''' </summary>
    Private Sub DeleteYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteYes.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error

        If Session("LoggedIn") = Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If


        Dim RS As Recordset = New Recordset
        Dim Field As String
        Dim ComponentID
        Dim Criteria As String
        Dim CurrentChar As Integer
        Dim InString As Integer
        Dim bizObject
        Dim FileName As String
        Dim Status

        ComponentID = Session("RecordLockComponentID")

        ' Validates the selected name before it is used in the criteria or file path; if nothing
        ' is selected, reading SelectedItem.Text fails and Show_error reports it.
        CheckAttachmentPath(Session("AttachmentUNC") & "\Component" & Session("RecordLockComponentID"), AttachmentList.SelectedItem.Text)

        ' Matches the row by module, component ID and the full stored path, the same path
        ' AddAttachment_Click saved, with quotes in the name doubled as they were on save.
        Criteria = "EAModule = 'Component' And EAModuleID = " & ComponentID & " and Filename = '" & Session("AttachmentUNC") & _
                    "\Component" & Session("RecordLockComponentID") & "\" & Replace(AttachmentList.SelectedItem.Text, "'", "''") & "'"

        bizObject = CreateObject("BeldaLia.biz")
        Status = bizObject.EADelete("Attachments", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        bizObject = Nothing
        ' The file is removed after the row, using the same folder-plus-name path.
        System.IO.File.Delete(Session("AttachmentUNC") & "\Component" & Session("RecordLockComponentID") & "\" & AttachmentList.SelectedItem.Text)

        AttachmentList.Items.Clear()
        bizObject = CreateObject("BeldaLia.biz")
        RS = bizObject.getAttachmentList(ComponentID, "Component", Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        If Not RS.EOF Then RS.MoveFirst()

        While Not RS.EOF
            FileName = RS.Fields.Item("FileName").Value
            InString = 1
            While InString <> 0
                CurrentChar = InStr(FileName, "\")
                InString = CurrentChar
                FileName = Mid(FileName, CurrentChar + 1)
            End While
            'now fill in the list box
            AttachmentList.Items.Add(FileName)
            RS.MoveNext()
        End While
        RS.Close()
        bizObject = Nothing

        DeleteAttachment.Text = Application("Item")(Session("Language") & " Delete Attachment")
        DeleteAttachment.Enabled = True
        DeleteYes.Enabled = False
        DeleteNo.Enabled = False

' Also reached after a successful delete, but then Err.Number is 0 and no message is shown.
Show_error:
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo Show_error

        ' Abandoning the session drops the record lock and login keys before returning to login.
        Session.Abandon()
        Response.Redirect("Login.aspx")
        Exit Sub

Show_error:

    End Sub

    ''' <summary>
    ''' Returns the business object's clock; with tracing off, any failure in the call returns the
    ''' web server's Now() instead.
    ''' </summary>
    Function GetServerTime() As DateTime
        Dim bizObject
        Dim ServerTime As DateTime

        If Session("Tracing") = "False" Then On Error GoTo Show_error

        bizObject = CreateObject("BeldaLia.biz")
        ServerTime = bizObject.GetServerTime()
        bizObject = Nothing
        Return ServerTime

Show_error:
        Return Now()

    End Function


    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
Show_error:

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if the page markup binds it to a control.
    ''' </summary>
    Private Sub AttachmentsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("Attachments.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ComponentAudit.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ComponentAssociations.aspx")
        Exit Sub

Show_error:

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if the page markup binds it to a control.
    ''' </summary>
    Private Sub AssetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ComponentAsset.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ChangePassword.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error

        Response.Redirect("ComponentSearch.aspx")
        Exit Sub
Show_error:

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if the page markup binds it to a control.
    ''' </summary>
    Private Sub Assets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Show_error

        Response.Redirect("Asset.aspx")
        Exit Sub
Show_error:

    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error

        Response.Redirect("Component.aspx")
        Exit Sub
Show_error:

    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ComponentAttributes.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ComponentFinances.aspx")
        Exit Sub

Show_error:

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if the page markup binds it to a control.
    ''' </summary>
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("AssetSchedule.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        ' Clears any asset and component locks and highlights, and sets the new-asset flags that
        ' Asset.aspx reads. Session keys ignore case, so "RecordlockAssetID" and
        ' "RecordLockAssetID" name the same entry.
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
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("RecordlockAssetID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")
        Exit Sub
Show_error:
    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        ' Drops the current component lock and flags a new component, so Component.aspx opens
        ' blank instead of on the component being edited.
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")

        Response.Redirect("Component.aspx")
        Exit Sub
Show_error:

    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then On Error GoTo Show_error
        Response.Redirect("ComponentAsset.aspx")
        Exit Sub

Show_error:

    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    ''' <summary>
    ''' Sends the selected attachment's bytes as a file download instead of rendering the page.
    ''' </summary>
    Private Sub SaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click

        'sends the currently selected attachment as a download
        Dim URL
        Dim Destination
        Dim Replace
        Dim File
        Dim strContent As String


        If Session("Tracing") = "False" Then On Error GoTo Show_error
        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to Save to Disk.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("LoggedIn") = Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Forward slashes here are accepted by GetFullPath on Windows, so the check resolves the
        ' same folder as the backslash paths elsewhere.
        CheckAttachmentPath(Session("AttachmentUNC") & "/Component" & Session("RecordLockComponentID"), AttachmentList.SelectedItem.Text)

        URL = Session("AttachmentURL") & "/Component" & Session("RecordLockComponentID") & "/" & AttachmentList.SelectedItem.Text
        Destination = Session("AttachmentUNC") & "/Component" & Session("RecordLockComponentID") & "/" & AttachmentList.SelectedItem.Text

        Response.ContentType = "application/octet-stream"
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        File = System.IO.Path.GetFileName(URL)

        ' Clearing headers and buffered content leaves only the file bytes in the response; the
        ' content type and disposition are therefore set again below.
        Response.ClearHeaders()
        Response.ClearContent()
        Response.Clear()
        Response.ContentType = "application/octet-stream"
        ' The "attachment" disposition with the bare name makes the browser save the file under
        ' that name instead of displaying it.
        Response.AddHeader("Content-Disposition", "attachment; filename=""" & AttachmentList.SelectedItem.Text & """")
        Response.Flush()

        ' Streams the file from the attachment share, not from the URL built above.
        Response.WriteFile(Destination)
        On Error GoTo 0 ' Response.End ends the request by an exception; no handler may swallow it
        Response.End()

Show_error:
        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to Save to Disk.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub ShowAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAttachment.Click

        'displays the currently selected attachment
        Dim URL As String
        Dim Destination As String

        ' Unlike the other handlers, this one has no error trap, so failures propagate.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If IsNothing(AttachmentList.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            Destination = Session("AttachmentSelected")
            ' EscapeDataString leaves apostrophes alone, and the URL sits inside a single-quoted
            ' JavaScript string, so ' is encoded by hand: "a b's.pdf" becomes "a%20b%27s.pdf".
            URL = Session("AttachmentURL") & "/Component" & Session("RecordLockComponentID") & "/" & Replace(Uri.EscapeDataString(AttachmentList.SelectedItem.Value), "'", "%27")
            ' The script is written into the response ahead of the page, so the browser opens the
            ' file's web URL in a new window.
            Response.Write("<script language='JavaScript'>" & vbLf)
            Response.Write("window.open('" & URL & "')" & vbLf)
            Response.Write("</script>" & vbLf)

        End If

        If Err.Number Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Please select an Attachment to display.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Throws unless Name, combined with Folder, resolves to a path inside Folder; callers use it
    ''' as a guard before building any path from a user-supplied name.
    ''' </summary>
    Private Sub CheckAttachmentPath(ByVal Folder As String, ByVal Name As String)
        ' Appending one separator after trimming means "D:\Att\Component5" becomes
        ' "D:\Att\Component5\", so a sibling like "D:\Att\Component50\x.doc" fails the prefix
        ' test.
        Dim BaseFolder As String = System.IO.Path.GetFullPath(Folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        ' GetFullPath resolves ".." segments, so "..\Component6\x.doc" under Component5 becomes
        ' "D:\Att\Component6\x.doc" and is rejected; a rooted Name replaces the base entirely in
        ' Combine and is rejected the same way.
        Dim FullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(BaseFolder, Name))
        ' Windows paths are case-insensitive, so the prefix comparison ignores case.
        If Not FullPath.StartsWith(BaseFolder, System.StringComparison.OrdinalIgnoreCase) Then
            Throw New System.UnauthorizedAccessException(Name)
        End If
    End Sub

End Class
