Option Strict Off
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.Data.OleDb
Imports System.Math
Imports System.Diagnostics

''' <summary>
''' Serves a web page for defining dependencies between items of the project in
''' Session("RecordLockProjectID"): a predecessor must meet a completion criteria before a successor
''' may start, with optional lock-down settings and a message. DataGrid1 is rebuilt by BindData in
''' one of two modes kept in Session("ProjectDependenciesDatagridType"): candidate items drawn from
''' several tables, or the saved Dependency rows. Grid clicks and the Select buttons write choices
''' into session keys and redirect to this page, whose first load copies them into the text boxes.
''' Navigation handlers stash the form in other session keys, which RestoreDirtyData puts back
''' afterwards. Saving validates, checks both criteria, then inserts or updates through a late-bound
''' business object.
''' </summary>
Public Class ProjectDependencies
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load on every request, so InitializeComponent completes before any user
    ''' code touches the controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, before the control event handlers, so BindData here always rebuilds
    ''' the grid first and a later handler may rebind it again. When Session("Tracing") is "False",
    ''' any run-time error jumps to the empty Err_Handler label and the rest of the load is skipped
    ''' without a message; with any other value, errors are left unhandled.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objResultsDataSet As DataSet
        Dim objData As Object

        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' Contact logins, including LDAP contacts, are sent to their console page instead of
        ' working on dependencies.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If
        ' A Label keeps its Text in view state, so without this reset a MsgBox script placed in
        ' ErrorMessage by an earlier postback would be rendered and shown again.
        ErrorMessage.Text = ""
        ' Translated text comes from Application state under the key made of the language and the
        ' English phrase, for example "French Dependencies for Project"; the project name is then
        ' appended.
        DependencyLabel.Text = (Application.Item(Session("Language") & " Dependencies for Project") & " " & Session("ProjectName"))

        ' If this is the first time through
        If Not Page.IsPostBack Then
            ' The comparison ignores case and only looks at paths, so the redirects this page
            ' makes to itself keep LastPage pointing at the page the user came from, which
            ' GoBack_Click later returns to.
            If Request.UrlReferrer Is Nothing OrElse String.Compare(Request.UrlReferrer.AbsolutePath, Request.Url.AbsolutePath, True) <> 0 Then
                Session.Remove("LastPage")
                ' With no referrer, LastPage stays removed and GoBack_Click then does nothing.
                If Not Request.UrlReferrer Is Nothing Then Session.Add("LastPage", Request.UrlReferrer.ToString())
            End If
        End If

        ' The grid lists the saved dependencies unless a handler has switched it to the
        ' project-item list.
        If IsNothing(Session("ProjectDependenciesDatagridType")) Then
            Session.Add("ProjectDependenciesDatagridType", "ShowAllDependencies")
        End If

        ' Only the first load of each redirect copies the selection from session into the form; on
        ' postbacks the boxes keep what the user typed through view state.
        If Not Page.IsPostBack Then
            PredecessorEAModule.Text = Session("SelectedProjectDependencyPredecessorEAModule")
            PredecessorEAModuleID.Text = Session("SelectedProjectDependencyPredecessorEAModuleID")
            SuccessorEAModule.Text = Session("SelectedProjectDependencySuccessorEAModule")
            SuccessorEAModuleID.Text = Session("SelectedProjectDependencySuccessorEAModuleID")
            Criteria.Text = Session("SelectedProjectDependencyCriteria")
            LockDownCriteria.Text = Session("SelectedProjectDependencyLockDownCriteria")
            Message.Text = Session("SelectedProjectDependencyMessage")

            ' In the project-item mode RecordLockProjectDependencyID holds the clicked item's ID
            ' rather than a DependencyID, so it is copied into DBID only when the grid shows
            ' dependencies.
            If Session("ProjectDependenciesDatagridType") = "ShowAllDependencies" Then
                DBID.Text = Session("RecordLockProjectDependencyID")
            End If

            ' A non-blank DBID means the form shows an existing Dependency, so the Save button is
            ' relabelled Modify; SaveAssociationType_Click then updates instead of inserting.
            If Not Trim(DBID.Text) = "" And Session("ProjectDependenciesDatagridType") = "ShowAllDependencies" Then
                SaveAssociationType.Text = Application.Item(Session("Language") & " Modify")
            End If

        End If ' If Not Page.IsPostBack Then

        ' The stored page index must be set before BindData, since DataBind renders the page the
        ' grid is currently on.
        If Not IsNothing(Session("ProjectDependenciesPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("ProjectDependenciesPageIndex"))
        End If

        ' Bind the data
        BindData()

        ' HighlightedProjectDependency is an item index on the current grid page, set by
        ' DataGrid1_Click; the selected row is painted gray on white text and Delete is enabled.
        If Not IsNothing(Session("HighlightedProjectDependency")) Then
            ' A datagrid row has been highlighted.
            DataGrid1.SelectedIndex = CInt(Session("HighlightedProjectDependency"))
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            DeleteAssociationType.Enabled = True
            ' The Select as Predecessor and Select as Successor buttons only make sense when
            ' project items are listed, since Button1_Click and Button2_Click copy the highlighted
            ' item's module and ID.
            If Session("ProjectDependenciesDatagridType") = "ShowAllProjectItems" Then
                Button1.Enabled = True
                Button2.Enabled = True
            End If
        Else
            ' With nothing highlighted, both select buttons and Delete are disabled so they cannot
            ' act on an empty selection.
            Button1.Enabled = False
            Button2.Enabled = False
            DeleteAssociationType.Enabled = False
        End If

        ' Called after the selection keys were copied in, so values stashed by SaveDirtyData
        ' before leaving the page take precedence over them.
        If Not Page.IsPostBack Then
            RestoreDirtyData
        End If

        ' English is the built-in text, so only other languages need Translate, and only on the
        ' first load because view state carries the translated text across postbacks.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate
        End If

        ' If there is a RecordLock on, and the record exists, use the record lock record as the default
        If Not IsNothing(Session("RecordLockProjectID")) AndAlso IsNumeric(Session("RecordLockProjectID")) Then

            ' Reset Worklog
            objResultsDataSet = New DataSet()
            ' The six blocks below replace the text of each side link with a count of related
            ' records whenever that count is above zero, in bold dark blue; since this runs after
            ' Translate, a count replaces the translated caption, and a link with no records keeps
            ' its caption.
            objData = CreateObject("BizClass.NET")
            ' Work-log rows for the locked project, newest first; only the number of rows returned
            ' in the first table is used.
            objResultsDataSet = objData.EAGet("ProjectWorkLog", "ProjectID", "ProjectID = " & Session("RecordLockProjectID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' Example: two rows give "2  Worklogs", one row gives "1  Worklog"; singular and
            ' plural are chosen only by the count being exactly one.
            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Worklog.ForeColor = Color.DarkBlue
                Worklog.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Worklog.Text = objResultsDataSet.Tables(0).Rows.Count & "  Worklog"
                Else
                    Worklog.Text = objResultsDataSet.Tables(0).Rows.Count & "  Worklogs"
                End If
            End If

            ' The data set and the business object are released before the next query reuses the
            ' same two variables.
            objResultsDataSet.Dispose()
            objData = Nothing

            ' Reset Resource
            objData = CreateObject("BizClass.NET")
            objResultsDataSet = objData.EAGet("ProjectResource", "ProjectResourceID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectResourceID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Resources.ForeColor = Color.DarkBlue
                Resources.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Resources.Text = objResultsDataSet.Tables(0).Rows.Count & "  Resource"
                Else
                    Resources.Text = objResultsDataSet.Tables(0).Rows.Count & "  Resources"
                End If
            End If

            objResultsDataSet.Dispose()
            objData = Nothing

            ' Reset Phases
            objData = CreateObject("BizClass.NET")
            ' Phases are counted with the same project filter as resources and items.
            objResultsDataSet = objData.EAGet("ProjectPhase", "ProjectPhaseID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectPhaseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Phases.ForeColor = Color.DarkBlue
                Phases.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Phases.Text = objResultsDataSet.Tables(0).Rows.Count & "  Phase"
                Else
                    Phases.Text = objResultsDataSet.Tables(0).Rows.Count & "  Phases"
                End If
            End If

            objResultsDataSet.Dispose()
            objData = Nothing

            ' Reset Items
            objData = CreateObject("BizClass.NET")
            objResultsDataSet = objData.EAGet("ProjectItem", "ProjectItemID", "ProjectID = " & Session("RecordLockProjectID"), 999, "ProjectItemID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Items.ForeColor = Color.DarkBlue
                Items.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Items.Text = objResultsDataSet.Tables(0).Rows.Count & "  Item"
                Else
                    Items.Text = objResultsDataSet.Tables(0).Rows.Count & "  Items"
                End If
            End If

            objResultsDataSet.Dispose()
            objData = Nothing

            ' Reset Attachments
            objData = CreateObject("BizClass.NET")
            ' Attachments are shared between modules, so they are matched on the module name
            ' 'Project' together with the project ID.
            objResultsDataSet = objData.EAGet("Attachments", "EAModuleID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = objResultsDataSet.Tables(0).Rows.Count & "  Attachment"
                Else
                    Attachments.Text = objResultsDataSet.Tables(0).Rows.Count & "  Attachments"
                End If
            End If

            objResultsDataSet.Dispose()
            objData = Nothing

            ' Reset Associations
            objData = CreateObject("BizClass.NET")
            ' An association can name the project on either side, so both the owning pair and the
            ' associated pair are tested; a link in either direction counts once per row.
            objResultsDataSet = objData.EAGet("Association", "AssociationID", "(EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID") & ") or (AssociatedEAModule = 'Project' and AssociatedEAModuleID = " & Session("RecordLockProjectID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Associations.Text = objResultsDataSet.Tables(0).Rows.Count & "  Association"
                Else
                    Associations.Text = objResultsDataSet.Tables(0).Rows.Count & "  Associations"
                End If
            End If

            objResultsDataSet.Dispose()
            objData = Nothing

            ' Reset Dependencies
            objData = CreateObject("BizClass.NET")
            ' Uses the same filter as the dependency mode of BindData, so the count matches the
            ' rows that grid can show.
            objResultsDataSet = objData.EAGet("Dependency", "DependencyID", "EAModule = 'Project' and EAModuleID = " & Session("RecordLockProjectID"), 999, "DependencyID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If objResultsDataSet.Tables(0).Rows.Count > 0 Then
                Dependencies.ForeColor = Color.DarkBlue
                Dependencies.Font.Bold = True
                If objResultsDataSet.Tables(0).Rows.Count = 1 Then
                    Dependencies.Text = objResultsDataSet.Tables(0).Rows.Count & "  Dependency"
                Else
                    Dependencies.Text = objResultsDataSet.Tables(0).Rows.Count & "  Dependencies"
                End If
            End If

            objResultsDataSet.Dispose()
            objData = Nothing

        End If

' Reached by falling through as well as by an error; nothing is reported in either case.
Err_Handler:

    End Sub

    ''' <summary>
    ''' Sets every caption from Application state using the key of the language, a space and the
    ''' English text; a missing key leaves the caption with whatever that lookup returns.
    ''' </summary>
    Private Sub Translate()
        Label3.Text          = (Application.Item(Session("Language") & " Step 1: Show all the Project Items - Click Here ->"))
        Label6.Text          = (Application.Item(Session("Language") & " This lists all available Project Items in the below datagrid."))
        SearchButton.Text    = (Application.Item(Session("Language") & " Search"))
        ProjectButton.Text   = (Application.Item(Session("Language") & " Project"))
        ' The count captions set here are overwritten later in Page_Load for any link that has
        ' related records.
        Resources.Text       = (Application.Item(Session("Language") & " Resources"))
        Phases.Text          = (Application.Item(Session("Language") & " Phases"))
        Items.Text           = (Application.Item(Session("Language") & " Items"))
        Attachments.Text     = (Application.Item(Session("Language") & " Attachments"))
        Associations.Text    = (Application.Item(Session("Language") & " Associations"))
        Dependencies.Text    = (Application.Item(Session("Language") & " Dependencies"))
        Worklog.Text         = (Application.Item(Session("Language") & " Worklogs"))
        Tracking.Text        = (Application.Item(Session("Language") & " Tracking"))
        Button4.Text         = (Application.Item(Session("Language") & " Show All Project Items"))

        Label4.Text          = (Application.Item(Session("Language") & " Step 2: Select the Predecessor, then Click Here ->"))
        Label5.Text          = (Application.Item(Session("Language") & " Highlight the Project Item in the below datagrid that must be 'completed' first, then click on 'Select as Predecessor'"))
        Button1.Text         = (Application.Item(Session("Language") & " Select as Predecessor"))

        Label7.Text          = (Application.Item(Session("Language") & " Step 3: Select the Successor, then Click Here ->"))
        Label8.Text          = (Application.Item(Session("Language") & " Highlight the Project Item in the below datagrid that cannot 'start' until the Predecessor is 'completed', then click on 'Select as Successor'"))
        Button2.Text         = (Application.Item(Session("Language") & " Select as Successor"))

        Label9.Text          = (Application.Item(Session("Language") & " Step 4: Specify the Predecessor 'Completion' Criteria, so the Successor can 'start'"))
        ' The completion criteria is written as a SQL Where condition, which is what
        ' SaveAssociationType_Click validates through CheckCriteria.
        Label10.Text         = (Application.Item(Session("Language") & " Use standard SQL 'Where' clause syntax, example: (Status = 'Closed' or Status = 'Resolved')"))

        Label11.Text         = (Application.Item(Session("Language") & " Step 5: Specify which Successor fields are to be 'Locked Down'"))
        ' The lock-down criteria is written as a SQL Set clause and is optional when saving.
        Label12.Text         = (Application.Item(Session("Language") & " Use standard SQL 'Set' clause syntax, example: Status = 'Pending'. This is to stop the Successor from 'starting'."))

        Label13.Text         = (Application.Item(Session("Language") & " Step 6: Display a message if the Successor 'starts' too 'early'."))
        Label14.Text         = (Application.Item(Session("Language") & " Provide a meaningful message, such as 'You cannot start installing Software until the Hardware is installed. See Project Item 123.'"))

        SaveAssociationType.Text   = (Application.Item(Session("Language") & " Save"))
        Clear.Text           = (Application.Item(Session("Language") & " Clear"))
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        Button3.Text         = (Application.Item(Session("Language") & " Show Dependencies"))
        Yes.Text             = (Application.Item(Session("Language") & " Yes"))
        No.Text              = (Application.Item(Session("Language") & " No"))
        MainConsole.Text     = (Application.Item(Session("Language") & " Main Console"))
        AdministratorConsole.Text     = (Application.Item(Session("Language") & " Project Console"))
        HelpLink.Text            = (Application.Item(Session("Language") & " Help"))
        LinkButton3.Text            = (Application.Item(Session("Language") & " Change My Profile"))
        ChangePassword.Text            = (Application.Item(Session("Language") & " Change My Password"))
        Logout.Text            = (Application.Item(Session("Language") & " Logout"))
        LinkButton2.Text            = (Application.Item(Session("Language") & " My Open Projects"))
    End Sub

    ''' <summary>
    ''' Stashes the form first so that returning here restores unsaved entries through
    ''' RestoreDirtyData.
    ''' </summary>
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ChangePassword.aspx")
Err_Handler:
    End Sub

    ''' <summary>
    ''' Flags the project search page to open the user's projects and resets its grid page; unlike
    ''' most navigation handlers it does not stash the form first.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        Session.Remove("OpenProjectRedirect")
        Session.Add("OpenProjectRedirect", "True")
        Session.Remove("ProjectSearchDatagridPage")
        Response.Redirect("ProjectSearch.aspx")
    End Sub

    ''' <summary>
    ''' Asks the late-bound business object whether the agent holds the given permission on the
    ''' module. If an error occurs with tracing off, the jump to Err_Handler skips the assignment,
    ''' so the function returns False, its default, and access is denied.
    ''' </summary>
    Function CheckPermissions(AgentID As String, PermissionType As String, EAModule As String) As Boolean
        Dim bizObject
        Dim boolReturnValue As Boolean

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' LDAP logins are checked by their login type rather than by the individual ID passed in.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        bizObject = CreateObject("EasyAccess.biz")

        ' The login type, login ID and session ID are passed on every business call in this page
        ' alongside the request itself.
        boolReturnValue = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckPermissions = boolReturnValue

        bizObject = Nothing

Err_Handler:

    End Function

    ''' <summary>
    ''' Opens the incident search only if the user may read incidents; otherwise the refusal is
    ''' shown by a VBScript MsgBox written into ErrorMessage and run in the browser.
    ''' </summary>
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        ' Single quotes in the login ID are doubled, as in a SQL string literal, before the ID is
        ' passed on.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to view the Incident Management module.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        Else
            ' These flags are read by the search page to decide what it lists.
            Session.Remove("Priority1Redirect")
            Session.Add("Priority1Redirect", "True")
            Session.Remove("OpenIncidentRedirect")
            Session.Add("OpenIncidentRedirect", "False")
            Response.Redirect("Search.aspx")
        End If

Err_Handler:
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ChangeProfile.aspx")

Err_Handler:
    End Sub

    ''' <summary>
    ''' Stashes the form, then returns to the page recorded in LastPage by Page_Load; with no
    ''' recorded page the postback simply re-renders this page.
    ''' </summary>
    Private Sub GoBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoBack.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        If Not IsNothing(Session("LastPage")) Then
            Response.Redirect(Session("LastPage"))
        End If

Err_Handler:
    End Sub

    ''' <summary>
    ''' The session is abandoned before the redirect so none of the keys used here survive into the
    ''' next login.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Session.Abandon()
        Response.Redirect("Login.aspx")

Err_Handler:
    End Sub

    ''' <summary>
    ''' Saves the new page index in session because Page_Load reapplies it on every later request
    ''' before binding.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        ' Set the CurrentPageIndex to the page the user clicked.
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        ' Rebind the data.
        Session.Remove("ProjectDependenciesPageIndex")
        Session.Add("ProjectDependenciesPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight is an item index within a page, so keeping it would select a different row
        ' on the new page.
        Session.Remove("HighlightedProjectDependency")
        ' Page_Load has already bound the old page, so binding again shows the page just chosen.
        BindData()
    End Sub

    ''' <summary>
    ''' Handles grid commands named ProjectDependencyID_Click, the command given to the ID link
    ''' column in both grid modes. The data key is C1 for project items or DependencyID for
    ''' dependencies, as set by BindData; cell numbers below follow the column order BindData
    ''' builds, so changing that order breaks these reads.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        Dim strProjectDependencyID As String

        If e.CommandName = "ProjectDependencyID_Click" Then
            strProjectDependencyID = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' In item mode cell 2 holds the item type and cell 1 the hidden ID column; cell 0
            ' holds a link button whose cell Text is empty, which is why the hidden column exists.
            ' The item is only remembered here and becomes predecessor or successor through
            ' Button1_Click or Button2_Click.
            If Session("ProjectDependenciesDatagridType") = "ShowAllProjectItems" Then
                Session.Remove("RecordLockProjectDependencyID")
                Session.Add("RecordLockProjectDependencyID", strProjectDependencyID)
                Session.Remove("HighlightedProjectDependency")
                Session.Add("HighlightedProjectDependency", e.Item.ItemIndex)
                Session.Remove("HighlightedProjectDependencyEAModule")
                Session.Add("HighlightedProjectDependencyEAModule", e.Item.Cells(2).Text)
                Session.Remove("HighlightedProjectDependencyEAModuleID")
                Session.Add("HighlightedProjectDependencyEAModuleID", e.Item.Cells(1).Text)
                ' Redirecting to the page itself makes the next load a first load, so Page_Load
                ' highlights the row and reads the session keys again.
                Response.Redirect("ProjectDependencies.aspx")
            End If

            ' In dependency mode cells 1 to 7 are successor module and ID, predecessor module and
            ' ID, completion criteria, lock-down criteria and message, and each is copied into the
            ' selection keys read by Page_Load.
            If Session("ProjectDependenciesDatagridType") = "ShowAllDependencies" Then
                Session.Remove("RecordLockProjectDependencyID")
                Session.Add("RecordLockProjectDependencyID", strProjectDependencyID)
                ' Highlight the selected item
                Session.Remove("HighlightedProjectDependency")
                Session.Add("HighlightedProjectDependency", e.Item.ItemIndex)
                Session.Remove("SelectedProjectDependencySuccessorEAModule")
                Session.Add("SelectedProjectDependencySuccessorEAModule", e.Item.Cells(1).Text)
                Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
                Session.Add("SelectedProjectDependencySuccessorEAModuleID", e.Item.Cells(2).Text)
                Session.Remove("SelectedProjectDependencyPredecessorEAModule")
                Session.Add("SelectedProjectDependencyPredecessorEAModule", e.Item.Cells(3).Text)
                Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
                Session.Add("SelectedProjectDependencyPredecessorEAModuleID", e.Item.Cells(4).Text)
                Session.Remove("SelectedProjectDependencyCriteria")
                Session.Add("SelectedProjectDependencyCriteria", e.Item.Cells(5).Text)
                Session.Remove("SelectedProjectDependencyLockDownCriteria")
                ' A DataGrid renders an empty or null value as "&nbsp;", so that text is stripped
                ' to give an empty field.
                Session.Add("SelectedProjectDependencyLockDownCriteria", Replace(e.Item.Cells(6).Text, "&nbsp;", ""))
                Session.Remove("SelectedProjectDependencyMessage")
                ' BindData HTML-encodes the message before binding, so it is decoded here to
                ' recover the text as it was typed; example "a &lt; b" becomes "a < b".
                Session.Add("SelectedProjectDependencyMessage", Server.HtmlDecode(Replace(e.Item.Cells(7).Text, "&nbsp;", "")))
                ' The stash is dropped so RestoreDirtyData cannot overwrite the row just chosen
                ' with earlier form contents.
                ClearDirtyData()
                Response.Redirect("ProjectDependencies.aspx")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DataGrid1 from scratch for the current mode: it queries through the late-bound
    ''' business object into an ADO recordset, copies that into a DataSet with OleDbDataAdapter,
    ''' recreates the columns, binds, and sets the paging labels. Columns are cleared and added each
    ''' time because one grid serves both modes with different layouts.
    ''' </summary>
    Sub BindData()
        Dim objData
        Dim dblRecCount As Object
        Dim FieldNameColumn As BoundColumn
        Dim strSelect As String
        Dim EditColumn As ButtonColumn
        Dim objDataAdapter As OleDbDataAdapter
        Dim objResultsDataSets As DataSet
        Dim AgentColumn As BoundColumn
        Dim ContactColumn As BoundColumn
        Dim ProjectColumn As BoundColumn
        Dim LogDateColumn As BoundColumn
        Dim CriteriaColumn As BoundColumn
        Dim LockDownCriteriaColumn As BoundColumn
        Dim PredecessorEAModuleColumn As BoundColumn
        Dim PredecessorEAModuleIDColumn As BoundColumn
        Dim MessageColumn As BoundColumn
        Dim ValueColumn As BoundColumn
        Dim ValueIDColumn As BoundColumn

        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim rstResults As New ADODB.Recordset

        ' Item mode lists every record that can become a predecessor or successor: changes,
        ' incidents, problems, known errors and tasks in the project's Tier1 value, plus the
        ' project's own ProjectItem rows.
        If Session("ProjectDependenciesDatagridType") = "ShowAllProjectItems" Then

            ' Every branch of the union aliases its columns C1 to C7 so the rows line up: ID,
            ' summary, a literal type name, sequence, two tier fields and the sequence again.
            ' Summary is cast to nvarchar(255) so each branch gives the same type for C2.
            ' Incidents are matched on Product instead of Tier1.
            strSelect = "Change.ChangeID as C1, Cast(Change.Summary as nvarchar(255)) As C2, 'Change' as C3, Change.Sequence as C4, Change.Tier1 as C5, Change.Tier2 as C6, Change.Sequence as C7 from Change where Change.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "' and Change.ChangeID > 0"
            strSelect = strSelect & " union select Incident.IncidentID as C1, Cast(Incident.Summary as nvarchar(255)) As C2, 'Incident' as C3, Incident.Sequence as C4, Incident.Product as C5, Incident.Version as C6, Incident.Sequence as C7 from Incident where Incident.Product = '" & Replace(Session("ProjectTier1"), "'", "''") & "' and Incident.IncidentID > 0 "
            strSelect = strSelect & " union select Problem.ProblemID as C1, Cast(Problem.Summary as nvarchar(255)) As C2, 'Problem' as C3, Problem.Sequence as C4, Problem.Tier1 as C5, Problem.Tier2 as C6, Problem.Sequence as C7 from Problem where Problem.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'  "
            strSelect = strSelect & " union select KnownError.KnownErrorID as C1, Cast(KnownError.Summary as nvarchar(255)) As C2, 'KnownError' as C3, KnownError.Sequence as C4, KnownError.Tier1 as C5, KnownError.Tier2 as C6, KnownError.Sequence as C7 from KnownError where KnownError.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'  "
            ' The query is spread over the arguments of EAGet below: this select list ends with
            ' the Task columns, and the where argument finishes the Task branch and appends the
            ' ProjectItem branch.
            strSelect = strSelect & " union select Task.TaskID as C1, Cast(Task.Summary as nvarchar(255)) as C2, 'Task' as C3, Task.Sequence as C4, Task.Tier1 as C5, Task.Tier2 as C6, Task.Sequence as C7 "
            objData = CreateObject("EasyAccess.biz")
            ' Rows are ordered by C6, the second tier shown as Phase, then by C4, the sequence.
            rstResults = objData.EAGet("Task", strSelect, "Task.Tier1 = '" & Replace(Session("ProjectTier1"), "'", "''") & "'  union select ProjectItem.ProjectItemID as C1, ProjectItem.Description as C2, 'ProjectItem' as C3, ProjectItem.Sequence as C4, ProjectItem.Tier1 as C5, ProjectItem.Tier2 as C6, ProjectItem.Sequence as C7 from ProjectItem where ProjectItem.ProjectID = " & Session("RecordLockProjectID"), 9999, " C6 Asc, C4 Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            dblRecCount = rstResults.RecordCount         ' Get record count.

            ' Set the name of the DataKeyField to the name of the ID column in the database.
            DataGrid1.DataKeyField = "C1"
            objDataAdapter = New OleDbDataAdapter()
            objResultsDataSets = New DataSet()
            ' This Fill overload reads an ADO recordset into a table named Results, which becomes
            ' Tables(0) of the new data set.
            objDataAdapter.Fill(objResultsDataSets, rstResults, "Results")

            DataGrid1.Columns.Clear()

            ' The clickable ID column raises ProjectDependencyID_Click; it must stay at index 0
            ' with the hidden ID at 1 and the type at 2, because DataGrid1_Click reads those
            ' cells.
            EditColumn = New ButtonColumn()
            EditColumn.HeaderText = Application.Item(Session("Language") & " Item ID")
            EditColumn.DataTextField = "C1"
            EditColumn.CommandName = "ProjectDependencyID_Click"
            EditColumn.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(EditColumn)

            FieldNameColumn = New BoundColumn()
            FieldNameColumn.HeaderText = Application.Item(Session("Language") & " Item ID")
            FieldNameColumn.DataField = "C1"
            ' Hidden but still bound, so its cell carries the ID as plain text for
            ' DataGrid1_Click.
            FieldNameColumn.Visible = False
            DataGrid1.Columns.Add(FieldNameColumn)

            AgentColumn = New BoundColumn()
            AgentColumn.HeaderText = Application.Item(Session("Language") & " Item Type")
            AgentColumn.DataField = "C3"
            DataGrid1.Columns.Add(AgentColumn)

            ContactColumn = New BoundColumn()
            ContactColumn.HeaderText = Application.Item(Session("Language") & " Phase")
            ContactColumn.DataField = "C6"
            DataGrid1.Columns.Add(ContactColumn)

            ProjectColumn = New BoundColumn()
            ProjectColumn.HeaderText = Application.Item(Session("Language") & " Sequence")
            ProjectColumn.DataField = "C4"
            DataGrid1.Columns.Add(ProjectColumn)

            LogDateColumn = New BoundColumn()
            LogDateColumn.HeaderText = Application.Item(Session("Language") & " Summary")
            LogDateColumn.DataField = "C2"
            DataGrid1.Columns.Add(LogDateColumn)

            ' When the recordset reports fewer than five rows the grid is put back on the first
            ' page before binding.
            If dblRecCount < 5 Then
                DataGrid1.CurrentPageIndex = 0
            End If

            DataGrid1.DataSource = objResultsDataSets.Tables(0)
            DataGrid1.DataBind()

            If DataGrid1.Items.Count = 0 Then
                ' No records were found.
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Visible = False
                ' A search string starting with "1=2" leaves the label untouched; the label is
                ' hidden in either case.
                If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then
                Else
                    NumFoundLabel.Text = Application.Item(Session("Language") & " No Project items were found.")
                    NumFoundLabel.ForeColor = Color.White
                End If
            Else
                ' Records were found, display the pager label.
                PageLabel1.Visible = True
                ' The page number shown is one-based, so index 0 reads "Viewing Page 1 Of n".
                PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
                DataGrid1.Visible = True
                PageLabel1.ForeColor = Color.White
                NumFoundLabel.Visible = True
                ' The range assumes 20 rows per page. Example: index 2 with 7 rows on it gives a
                ' start of 3 * 20 - 19 = 41 and an end of 41 + 7 - 1 = 47, shown as "Displaying
                ' 41-47 Of" followed by the record count.
                Dim numCurrentPageStart As Integer = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                Dim numCurrentPageEnd As Integer = numCurrentPageStart + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & numCurrentPageStart & "-" & numCurrentPageEnd & " " & Application.Item(Session("Language") & " Of") & " " & dblRecCount
                NumFoundLabel.ForeColor = Color.White
            End If

            objDataAdapter.Dispose()

        Else
            ' Show the project dependency types

            objData = CreateObject("EasyAccess.biz")
            ' Dependency mode lists every Dependency row owned by the locked project, the same
            ' filter Page_Load uses to count them.
            rstResults = objData.EAGet("Dependency", "*", "EAModule = 'Project' And EAModuleID = " & Session("RecordLockProjectID"), 10000, "EAModule Asc, EAModuleID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            dblRecCount = rstResults.RecordCount         ' Get record count.

            ' Set the name of the DataKeyField to the name of the ID column in the database.
            DataGrid1.DataKeyField = "DependencyID"

            objDataAdapter = New OleDbDataAdapter()
            objResultsDataSets = New DataSet()
            objDataAdapter.Fill(objResultsDataSets, rstResults, "Results")

            DataGrid1.Columns.Clear()

            ' Column order here fixes the cell numbers DataGrid1_Click reads: link 0, successor
            ' module 1 and ID 2, predecessor module 3 and ID 4, criteria 5, lock-down criteria 6,
            ' message 7.
            EditColumn = New ButtonColumn()
            EditColumn.HeaderText = Application.Item(Session("Language") & " ID")
            EditColumn.DataTextField = "DependencyID"
            EditColumn.CommandName = "ProjectDependencyID_Click"
            EditColumn.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(EditColumn)

            ValueColumn = New BoundColumn()
            ValueColumn.HeaderText = Application.Item(Session("Language") & " Project Item")
            ValueColumn.DataField = "SuccessorEAModule"
            DataGrid1.Columns.Add(ValueColumn)

            ValueIDColumn = New BoundColumn()
            ValueIDColumn.HeaderText = Application.Item(Session("Language") & " ID")
            ValueIDColumn.DataField = "SuccessorEAModuleID"
            DataGrid1.Columns.Add(ValueIDColumn)

            PredecessorEAModuleColumn = New BoundColumn()
            PredecessorEAModuleColumn.HeaderText = Application.Item(Session("Language") & " Depends on")
            PredecessorEAModuleColumn.DataField = "PredecessorEAModule"
            DataGrid1.Columns.Add(PredecessorEAModuleColumn)

            PredecessorEAModuleIDColumn = New BoundColumn()
            PredecessorEAModuleIDColumn.HeaderText = Application.Item(Session("Language") & " ID")
            PredecessorEAModuleIDColumn.DataField = "PredecessorEAModuleID"
            DataGrid1.Columns.Add(PredecessorEAModuleIDColumn)

            CriteriaColumn = New BoundColumn()
            CriteriaColumn.HeaderText = Application.Item(Session("Language") & " Meeting the Criteria")
            CriteriaColumn.DataField = "SuccessionCriteria"
            DataGrid1.Columns.Add(CriteriaColumn)

            LockDownCriteriaColumn = New BoundColumn()
            LockDownCriteriaColumn.HeaderText = Application.Item(Session("Language") & " Lock Down Criteria")
            LockDownCriteriaColumn.DataField = "LockDownCriteria"
            DataGrid1.Columns.Add(LockDownCriteriaColumn)

            MessageColumn = New BoundColumn()
            MessageColumn.HeaderText = Application.Item(Session("Language") & " Dependency Message")
            MessageColumn.DataField = "DependencyMessage"
            DataGrid1.Columns.Add(MessageColumn)

            ' Messages are HTML-encoded so markup typed into a message is shown as text in the
            ' grid; null messages are skipped because encoding needs a value, and DataGrid1_Click
            ' decodes the text again.
            For Each objRow As DataRow In objResultsDataSets.Tables(0).Rows
                If Not IsDBNull(objRow("DependencyMessage")) Then objRow("DependencyMessage") = Server.HtmlEncode(objRow("DependencyMessage"))
            Next

            DataGrid1.DataSource = objResultsDataSets.Tables(0)
            DataGrid1.DataBind()

            If DataGrid1.Items.Count = 0 Then
                ' No records were found.
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                ' A search string starting with "1=2" blanks the count label instead of reporting
                ' that nothing was found.
                If Left(CStr(Session("gbl_SearchCriteriaString")), 3) = "1=2" Then
                    NumFoundLabel.Text = ""
                Else
                    NumFoundLabel.Text = Application.Item(Session("Language") & " No DependenciesTypes found.")
                    NumFoundLabel.ForeColor = Color.White
                End If
            Else
                ' Records were found, display the pager label.
                PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Color.White
                DataGrid1.Visible = True
                ' Same 20-rows-per-page arithmetic as in item mode.
                Dim numCurrentPageStart As Integer = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                Dim numCurrentPageEnd As Integer = numCurrentPageStart + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & numCurrentPageStart & "-" & numCurrentPageEnd & " " & Application.Item(Session("Language") & " Of") & " " & dblRecCount
                NumFoundLabel.ForeColor = Color.White
            End If
            objDataAdapter.Dispose()
        End If
        ' Reached in both modes, releasing the business object created in either branch.
        objData = Nothing

        ' Set the correct text on the datagrid
        If Not IsNothing(Session("ProjectDependenciesPageIndex")) Then
            DataGrid1.CurrentPageIndex = CInt(Session("ProjectDependenciesPageIndex"))
        End If

' Any error with tracing off ends the bind silently, leaving the grid as it was.
Err_Handler:
    End Sub

    ''' <summary>
    ''' Stashes the form, then goes to the console page kept in session for this login.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect(Session("ConsolePage"))

Err_Handler:
    End Sub


    ''' <summary>
    ''' Empties the form and every selection key, returns the grid to its first page and disables
    ''' the actions that need a selection, without changing the grid mode.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        PredecessorEAModule.Text = ""
        PredecessorEAModuleID.Text = ""
        SuccessorEAModule.Text = ""
        SuccessorEAModuleID.Text = ""
        Criteria.Text = ""
        LockDownCriteria.Text = ""
        Message.Text = ""
        DBID.Text = ""
        ErrorMessage.Text = ""

        DeleteAssociationType.Enabled = False
        ' The Delete button may be showing "Are You Sure?" from DeleteAssociationType_Click, so
        ' its caption is reset.
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("RecordLockProjectDependencyID")
        Session.Remove("ProjectDependenciesPageIndex")
        Session.Remove("SelectedProjectDependencyPredecessorEAModule")
        Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
        Session.Remove("SelectedProjectDependencySuccessorEAModule")
        Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Remove("SelectedProjectDependencyMessage")
        Session.Remove("RecordLockProjectDependencyID")
        ' Stores page 0 so Page_Load starts the grid on the first page on later requests too.
        Session.Add("ProjectDependenciesPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        SaveAssociationType.Text = (Application.Item(Session("Language") & " Save"))
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        Yes.Enabled = False
        No.Enabled = False
        Button1.Enabled = False
        Button2.Enabled = False
        ' The stash is cleared around the rebind so no earlier form contents return on the next
        ' first load.
        ClearDirtyData
        BindData()
        ClearDirtyData

Err_Handler:
    End Sub

    ''' <summary>
    ''' Copies the eight form fields into session keys prefixed ProjectDependencies, which
    ''' RestoreDirtyData reads back on the next first load. TextBox.Text returns an empty string
    ''' rather than Nothing, so each check passes and every field is stored, empty ones included.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        ' DBID is stashed too, so returning here still knows which Dependency is being edited.
        If Not IsNothing(DBID.Text) Then
            Session.Remove("ProjectDependenciesdbid")
            Session.Add("ProjectDependenciesdbid", DBID.Text)
        End If
        If Not IsNothing(PredecessorEAModule.Text) Then
            Session.Remove("ProjectDependenciesPredecessorEAModule")
            Session.Add("ProjectDependenciesPredecessorEAModule", PredecessorEAModule.Text)
        End If
        If Not IsNothing(PredecessorEAModuleID.Text) Then
            Session.Remove("ProjectDependenciesPredecessorEAModuleID")
            Session.Add("ProjectDependenciesPredecessorEAModuleID", PredecessorEAModuleID.Text)
        End If
        If Not IsNothing(SuccessorEAModule.Text) Then
            Session.Remove("ProjectDependenciesSuccessorEAModule")
            Session.Add("ProjectDependenciesSuccessorEAModule", SuccessorEAModule.Text)
        End If
        If Not IsNothing(SuccessorEAModuleID.Text) Then
            Session.Remove("ProjectDependenciesSuccessorEAModuleID")
            Session.Add("ProjectDependenciesSuccessorEAModuleID", SuccessorEAModuleID.Text)
        End If
        If Not IsNothing(Criteria.Text) Then
            Session.Remove("ProjectDependenciesCriteria")
            Session.Add("ProjectDependenciesCriteria", Criteria.Text)
        End If
        If Not IsNothing(LockDownCriteria.Text) Then
            Session.Remove("ProjectDependenciesLockDownCriteria")
            Session.Add("ProjectDependenciesLockDownCriteria", LockDownCriteria.Text)
        End If
        If Not IsNothing(Message.Text) Then
            Session.Remove("ProjectDependenciesMessage")
            Session.Add("ProjectDependenciesMessage", Message.Text)
        End If
Err_Handler:
    End Sub

    ''' <summary>
    ''' Reverses SaveDirtyData, putting each stashed value back only when its key exists; a stashed
    ''' empty string replaces whatever the selection keys filled in. Page_Load calls it only on
    ''' first loads, after the selection keys have been copied.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Not IsNothing(Session("ProjectDependenciesdbid")) Then
            DBID.Text = Session("ProjectDependenciesdbid")
        End If
        If Not IsNothing(Session("ProjectDependenciesPredecessorEAModule")) Then
            PredecessorEAModule.Text = Session("ProjectDependenciesPredecessorEAModule")
        End If
        If Not IsNothing(Session("ProjectDependenciesPredecessorEAModuleID")) Then
            PredecessorEAModuleID.Text = Session("ProjectDependenciesPredecessorEAModuleID")
        End If
        If Not IsNothing(Session("ProjectDependenciesSuccessorEAModule")) Then
            SuccessorEAModule.Text = Session("ProjectDependenciesSuccessorEAModule")
        End If
        If Not IsNothing(Session("ProjectDependenciesSuccessorEAModuleID")) Then
            SuccessorEAModuleID.Text = Session("ProjectDependenciesSuccessorEAModuleID")
        End If
        If Not IsNothing(Session("ProjectDependenciesCriteria")) Then
            Criteria.Text = Session("ProjectDependenciesCriteria")
        End If
        If Not IsNothing(Session("ProjectDependenciesLockDownCriteria")) Then
            LockDownCriteria.Text = Session("ProjectDependenciesLockDownCriteria")
        End If
        If Not IsNothing(Session("ProjectDependenciesMessage")) Then
            Message.Text = Session("ProjectDependenciesMessage")
        End If
Err_Handler:
    End Sub

    ''' <summary>
    ''' Removes all eight stash keys, after which first loads show only the selection keys; called
    ''' whenever a new selection, a clear or a delete makes the stash out of date.
    ''' </summary>
    Private Sub ClearDirtyData()
        Session.Remove("ProjectDependenciesdbid")
        Session.Remove("ProjectDependenciesPredecessorEAModule")
        Session.Remove("ProjectDependenciesPredecessorEAModuleID")
        Session.Remove("ProjectDependenciesSuccessorEAModule")
        Session.Remove("ProjectDependenciesSuccessorEAModuleID")
        Session.Remove("ProjectDependenciesCriteria")
        Session.Remove("ProjectDependenciesLockDownCriteria")
        Session.Remove("ProjectDependenciesMessage")
    End Sub

    ''' <summary>
    ''' Saves the form as a Dependency of the locked project: permission check, field checks in
    ''' order with the first failure shown as a MsgBox, criteria checks, then an insert or update,
    ''' after which the grid switches to the dependency list.
    ''' </summary>
    Private Sub SaveAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAssociationType.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Check permissions
        Dim objBizClass As New bizClass
        ' Requires Modify permission on the Project module; without it nothing is validated or
        ' saved.
        If Not objBizClass.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            objBizClass = Nothing
            Exit Sub
        End If
        objBizClass = Nothing

        ' Save the criteria in case there are errors and user must come back.
        Session.Remove("SuccessionCriteria")
        ' The criteria is kept in session before any check, so it is available even when
        ' validation below stops the save.
        Session.Add("SuccessionCriteria", Criteria.Text)

        ' Make sure the values are valid
        Dim lngID As Long
        If Len(Trim(PredecessorEAModule.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Predecessor EAModule.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' IDs must parse as a Long, because they are placed in the SQL unquoted; lngID only
        ' receives the parse result.
        If Len(Trim(PredecessorEAModuleID.Text)) = 0 Or Not Long.TryParse(PredecessorEAModuleID.Text, lngID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Predecessor EAModule ID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Len(Trim(SuccessorEAModule.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Successor EAModule.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Len(Trim(SuccessorEAModuleID.Text)) = 0 Or Not Long.TryParse(SuccessorEAModuleID.Text, lngID) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Successor EAModule ID.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The completion criteria is required; the lock-down criteria and the message are not.
        If Len(Trim(Criteria.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Completion Criteria.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim objClassName
        Dim varReturnValue As Boolean

        objClassName = CreateObject("EasyAccess.biz")

        ' The criteria must pass IsPlainCriteria and then be accepted by CheckCriteria for the
        ' Project module; AndAlso skips the business call when the first check fails.
        varReturnValue = IsPlainCriteria(Criteria.Text) AndAlso objClassName.CheckCriteria("Project", Criteria.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objClassName = Nothing

        If varReturnValue = False Then
            ' SQL Syntax error
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Criteria is invalid SQL Syntax. Please correct.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A blank lock-down criteria is allowed and is not checked.
        If Trim(LockDownCriteria.Text) <> "" Then
            objClassName = CreateObject("EasyAccess.biz")

            varReturnValue = IsPlainCriteria(LockDownCriteria.Text) AndAlso objClassName.CheckCriteria("Project", LockDownCriteria.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)

            objClassName = Nothing

            If varReturnValue = False Then
                ' SQL Syntax error
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Lock Down Criteria is invalid SQL Syntax. Please correct.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' A DBID that is not a whole number is used unquoted in the update filter, so the save
        ' stops here without a message.
        If Trim(DBID.Text) <> "" And Not Long.TryParse(DBID.Text, lngID) Then
            Exit Sub
        End If

        ' Update the record
        Dim bizObject
        Dim i As Object
        Dim strUserName As String
        ' The array holds 256 slots, of which only the first nine are filled; every text value is
        ' single-quoted with inner quotes doubled. Example: criteria Status = 'Closed' becomes
        ' SuccessionCriteria = 'Status = ''Closed'''.
        Dim varFields(255)

        varFields(0) = "PredecessorEAModule = '" & Replace(PredecessorEAModule.Text, "'", "''") & "'"
        varFields(1) = "PredecessorEAModuleID = " & Replace(PredecessorEAModuleID.Text, "'", "''")
        varFields(2) = "SuccessorEAModule = '" & Replace(SuccessorEAModule.Text, "'", "''") & "'"
        varFields(3) = "SuccessorEAModuleID = " & Replace(SuccessorEAModuleID.Text, "'", "''")
        varFields(4) = "SuccessionCriteria = '" & Replace(Criteria.Text, "'", "''") & "'"
        varFields(5) = "EAModule = 'Project'"
        ' The owner is always the locked project, so the dependency appears under that project's
        ' filter in BindData.
        varFields(6) = "EAModuleID = " & Session("RecordLockProjectID")
        varFields(7) = "LockDownCriteria = '" & Replace(LockDownCriteria.Text, "'", "''") & "'"
        varFields(8) = "DependencyMessage = '" & Replace(Message.Text, "'", "''") & "'"

        bizObject = CreateObject("EasyAccess.biz")

        ' A blank DBID means a new record; the ID returned by EASave is kept in DBID so a second
        ' click updates the same record instead of inserting another.
        If Trim(DBID.Text) = "" Then
            DBID.Text = bizObject.EASave("Dependency", "DependencyID", varFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            i = DBID.Text
            strUserName = Session("LoginID")
            ' The existing record is located by DependencyID and updated with the same field list,
            ' along with the user's login ID.
            varReturnValue = bizObject.EAupdate(i, "Dependency", "DependencyID = " & i, strUserName, varFields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        bizObject = Nothing

        ' After saving, the grid shows the dependency list so the new or changed row is visible.
        Session.Remove("ProjectDependenciesDatagridType")
        Session.Add("ProjectDependenciesDatagridType", "ShowAllDependencies")
        ' Rebind the data.
        BindData

        ' Update the Save button
        SaveAssociationType.Text = (Application.Item(Session("Language") & " Modify"))

Err_Handler:
        ' Reached on success too, when Err.Number is 0 and nothing is shown. On an error, double
        ' quotes are doubled and line breaks replaced by spaces so the description stays one valid
        ' VBScript string literal. Example: a description containing the word "x" in quotes
        ' becomes MsgBox "... ""x"" ...".
        If Err.Number <> 0 Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' First step of a two-step delete: with a Dependency loaded it asks for confirmation and
    ''' enables Yes and No, leaving Yes_Click to delete.
    ''' </summary>
    Private Sub DeleteAssociationType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAssociationType.Click
        ' A blank DBID means no saved Dependency is loaded, so there is nothing to delete.
        If Trim(DBID.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Dependency to Delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Ask if the user is sure
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Are You Sure?"))
        DeleteAssociationType.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

    End Sub

    ''' <summary>
    ''' Confirms the delete: requires Modify permission on Project, deletes the Dependency in DBID,
    ''' then resets the form, selection keys, stash and grid page as Clear_Click does, and rebinds.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        ' Check permissions
        Dim objBizClass As New bizClass
        If Not objBizClass.CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Modify", "Project") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permissions to Modify a Project.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            objBizClass = Nothing
            Exit Sub
        End If
        objBizClass = Nothing

        ' Delete the record
        Dim objClassName
        Dim i As Object
        Dim lngID As Long

        ' The delete only runs when DBID parses as a Long, because it is placed unquoted in the
        ' filter; otherwise the form is still reset below.
        If Long.TryParse(DBID.Text, lngID) Then
            objClassName = CreateObject("EasyAccess.biz")
            i = objClassName.EADelete("Dependency", "DependencyID = " & DBID.Text, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objClassName = Nothing
        End If

        PredecessorEAModule.Text = ""
        PredecessorEAModuleID.Text = ""
        SuccessorEAModule.Text = ""
        SuccessorEAModuleID.Text = ""
        Criteria.Text = ""
        LockDownCriteria.Text = ""
        Message.Text = ""
        DBID.Text = ""
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        DeleteAssociationType.Enabled = False
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("RecordLockProjectDependencyID")
        Session.Remove("ProjectDependenciesPageIndex")
        Session.Remove("SelectedProjectDependencyPredecessorEAModule")
        Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
        Session.Remove("SelectedProjectDependencySuccessorEAModule")
        Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
        Session.Remove("RecordLockProjectDependencyID")
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Remove("SelectedProjectDependencyMessage")
        ' The page index is stored as the string "0"; Page_Load converts it with CInt either way.
        Session.Add("ProjectDependenciesPageIndex", "0")
        DataGrid1.CurrentPageIndex = 0
        SaveAssociationType.Text = (Application.Item(Session("Language") & " Save"))
        Button1.Enabled = False
        Button2.Enabled = False
        ClearDirtyData
        BindData()

Err_Handler:

    End Sub

    ''' <summary>
    ''' Cancels the confirmation, restoring the Delete caption and enabling it again because a
    ''' Dependency is still loaded.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        DeleteAssociationType.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' Stashes the form before opening the project console so returning restores unsaved entries.
    ''' </summary>
    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectConsole.aspx")

Err_Handler:
    End Sub

    ''' <summary>
    ''' Stashes the form before moving to the project search.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectSearch.aspx")

Err_Handler:
    End Sub

    Private Sub ProjectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("Project.aspx")

Err_Handler:
    End Sub

    Private Sub Resources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resources.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectResources.aspx")

Err_Handler:
    End Sub

    Private Sub Phases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phases.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectPhases.aspx")

Err_Handler:
    End Sub

    ''' <summary>
    ''' Same pattern as the other side links, but Protected and without a Handles clause.
    ''' </summary>
    Protected Sub Items_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectItems.aspx")

Err_Handler:

    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectWorklog.aspx")

Err_Handler:

    End Sub

    Private Sub Tracking_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tracking.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectTracking.aspx")

Err_Handler:

    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectAssociations.aspx")

Err_Handler:

    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        SaveDirtyData

        Response.Redirect("ProjectAttachments.aspx")

Err_Handler:

    End Sub

    ''' <summary>
    ''' Switches the grid to the saved dependency list and drops the current form contents and
    ''' selection, including the highlighted item, so the user starts from a clean form; the stash
    ''' is left in place.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        PredecessorEAModule.Text = ""
        PredecessorEAModuleID.Text = ""
        SuccessorEAModule.Text = ""
        SuccessorEAModuleID.Text = ""
        Criteria.Text = ""
        LockDownCriteria.Text = ""
        Message.Text = ""
        DBID.Text = ""
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("RecordLockProjectDependencyID")
        Session.Remove("ProjectDependenciesPageIndex")
        Session.Remove("SelectedProjectDependencyPredecessorEAModule")
        Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
        Session.Remove("SelectedProjectDependencySuccessorEAModule")
        Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Remove("SelectedProjectDependencyMessage")
        Session.Remove("RecordLockProjectDependencyID")
        SaveAssociationType.Text = (Application.Item(Session("Language") & " Save"))
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("HighlightedProjectDependencyEAModule")
        Session.Remove("HighlightedProjectDependencyEAModuleID")
        ' Remove then Add replaces the mode value, since Add on an existing key would not be
        ' expected to leave two values here; BindData reads it immediately after.
        Session.Remove("ProjectDependenciesDatagridType")
        Session.Add("ProjectDependenciesDatagridType", "ShowAllDependencies")
        BindData()

    End Sub

    ''' <summary>
    ''' Switches the grid to the list of candidate project items, clearing the form and selection so
    ''' a new dependency can be built with Button1 and Button2.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        PredecessorEAModule.Text = ""
        PredecessorEAModuleID.Text = ""
        SuccessorEAModule.Text = ""
        SuccessorEAModuleID.Text = ""
        Criteria.Text = ""
        LockDownCriteria.Text = ""
        Message.Text = ""
        DBID.Text = ""
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("RecordLockProjectDependencyID")
        Session.Remove("ProjectDependenciesPageIndex")
        Session.Remove("SelectedProjectDependencyPredecessorEAModule")
        Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
        Session.Remove("SelectedProjectDependencySuccessorEAModule")
        Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Remove("SelectedProjectDependencyMessage")
        Session.Remove("RecordLockProjectDependencyID")
        SaveAssociationType.Text = (Application.Item(Session("Language") & " Save"))
        DeleteAssociationType.Text = (Application.Item(Session("Language") & " Delete"))
        Yes.Enabled = False
        No.Enabled = False
        Session.Remove("ProjectDependenciesDatagridType")
        Session.Add("ProjectDependenciesDatagridType", "ShowAllProjectItems")
        BindData()

Err_Handler:

    End Sub

    ''' <summary>
    ''' Makes the highlighted item the predecessor. The criteria, lock-down criteria and message
    ''' being typed are copied into the selection keys as well, because the redirect below reloads
    ''' every field from those keys on the first load. The highlight keys are removed so the next
    ''' pick starts fresh.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Set the Session var and update the textbox
        PredecessorEAModule.Text = Session("HighlightedProjectDependencyEAModule")
        PredecessorEAModuleID.Text = Session("HighlightedProjectDependencyEAModuleID")
        Session.Remove("SelectedProjectDependencyPredecessorEAModule")
        Session.Add("SelectedProjectDependencyPredecessorEAModule", Session("HighlightedProjectDependencyEAModule"))
        Session.Remove("SelectedProjectDependencyPredecessorEAModuleID")
        Session.Add("SelectedProjectDependencyPredecessorEAModuleID", Session("HighlightedProjectDependencyEAModuleID"))
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Add("SelectedProjectDependencyCriteria", Criteria.Text)
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Add("SelectedProjectDependencyLockDownCriteria", LockDownCriteria.Text)
        Session.Remove("SelectedProjectDependencyMessage")
        Session.Add("SelectedProjectDependencyMessage", Message.Text)
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("HighlightedProjectDependencyEAModule")
        Session.Remove("HighlightedProjectDependencyEAModuleID")
        BindData()
        ' Redirecting to the page itself triggers the first-load path of Page_Load, which fills
        ' the text boxes from the selection keys just written.
        Response.Redirect("ProjectDependencies.aspx")
    End Sub

    ''' <summary>
    ''' Same as Button1_Click but fills the successor fields, keeping the other typed fields through
    ''' the selection keys across the redirect.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Set the Session var and update the textbox
        SuccessorEAModule.Text = Session("HighlightedProjectDependencyEAModule")
        SuccessorEAModuleID.Text = Session("HighlightedProjectDependencyEAModuleID")
        Session.Remove("SelectedProjectDependencySuccessorEAModule")
        Session.Add("SelectedProjectDependencySuccessorEAModule", Session("HighlightedProjectDependencyEAModule"))
        Session.Remove("SelectedProjectDependencySuccessorEAModuleID")
        Session.Add("SelectedProjectDependencySuccessorEAModuleID", Session("HighlightedProjectDependencyEAModuleID"))
        Session.Remove("SelectedProjectDependencyCriteria")
        Session.Add("SelectedProjectDependencyCriteria", Criteria.Text)
        Session.Remove("SelectedProjectDependencyLockDownCriteria")
        Session.Add("SelectedProjectDependencyLockDownCriteria", LockDownCriteria.Text)
        Session.Remove("SelectedProjectDependencyMessage")
        Session.Add("SelectedProjectDependencyMessage", Message.Text)
        Session.Remove("HighlightedProjectDependency")
        Session.Remove("HighlightedProjectDependencyEAModule")
        Session.Remove("HighlightedProjectDependencyEAModuleID")
        BindData()
        Response.Redirect("ProjectDependencies.aspx")
    End Sub

    ''' <summary>
    ''' Opens help without stashing the form, so unsaved entries are not carried back here.
    ''' </summary>
    Private Sub HelpLink_Click(sender As Object, e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
