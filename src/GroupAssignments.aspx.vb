Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Public Class groupassignments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs before Page_Load and only calls the designer hook, which is empty here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, including postbacks, before the control event handlers, so each check
    ''' and dropdown seeding below also applies when a button or dropdown posts back.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim bizObject As Object
        Dim EA As Object

        ' The error handler is installed only when tracing is explicitly "False". With any other
        ' value, including an unset one, errors are raised normally instead of being turned into
        ' the message box at the end.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' Contact logins are sent back to their console, so only agent-type logins reach the admin
        ' checks below.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Applies the user's stored locale to the session. A stored value of 0 leaves the current
        ' LCID unchanged.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Cleared on every request so a message script emitted by an earlier request does not
        ' replay.
        ErrorMessage.Text = ""

        ' A missing LoggedIn entry means the session expired or was never set up. The query flag
        ' lets the login page show the timeout case.
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Non-administrators get only the message box. Leaving here skips dropdown seeding and
        ' grid binding, so the page renders without data.
        If Session("IsAdmin") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You must be an Administrator to view this page.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        Dim theRS As New ADODB.Recordset
        Dim RS As ADODB.Recordset


        ' Also confirms that the agent's stored status is not "Logged Out", which can change after
        ' the session was created.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        ' Items are added only while a list is empty. On postback, view state restores the lists,
        ' so this keeps them from being added twice. The leading "" entry is the "no module"
        ' choice that Save and Search test for.
        If EAModule.Items.Count < 1 Then
            EAModule.Items.Add("")
            EAModule.Items.Add("Incident")
            EAModule.Items.Add("Problem")
            EAModule.Items.Add("KnownError")
            EAModule.Items.Add("Change")
            EAModule.Items.Add("Task")
            EAModule.Items.Add("Requisition")
        End If

        ' A single space is the "nothing selected" placeholder for each tier list, and the Save,
        ' Search and cascade handlers compare against exactly " ".
        If Product.Items.Count < 1 Then
            Product.Items.Add(" ")
        End If

        If Version.Items.Count < 1 Then
            Version.Items.Add(" ")
        End If

        If Platform.Items.Count < 1 Then
            Platform.Items.Add(" ")
        End If

        If Database.Items.Count < 1 Then
            Database.Items.Add(" ")
        End If

        Dim theRestriction As String
        Dim tempID As Object

        ' Group names are fetched only on the first GET, and view state keeps them across
        ' postbacks.
        If Page.IsPostBack = False Then
            If AssignToGroup.Items.Count < 1 Then
                AssignToGroup.Items.Add(" ")
                EA = CreateObject("EasyAccess.biz")

                ' Every active group except Contacts, capped at 9999 rows. The " " entry added
                ' above stays first as the placeholder that Save rejects.
                theRS = EA.EAGet("Groups", "GroupName", "GroupName <> 'Contacts' and GroupStatus = 'Active'", 9999, "GroupName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If theRS.EOF Then
                    theRS.Close()
                    EA = Nothing
                Else
                    ' The recordset is sorted again locally, so the list order does not depend on
                    ' the order the business object returns.
                    theRS.Sort = "GroupName ASC"
                    theRS.MoveFirst()

                    While theRS.EOF = False
                        AssignToGroup.Items.Add(New ListItem(theRS.Fields("GroupName").Value, theRS.Fields("GroupName").Value))
                        theRS.MoveNext()
                    End While

                    theRS.Close()
                    EA = Nothing
                End If
            End If
        End If

        ' Set by DataGrid1_Click just before it redirects here, so a clicked grid row arrives as a
        ' fresh GET carrying this ID.
        tempID = Session("RecordLockGroupAssignmentID")
        If tempID IsNot Nothing And Page.IsPostBack = False Then
            theRestriction = "GroupAssignmentID = " & tempID
            EA = CreateObject("EasyAccess.biz")
            ' The restriction is built by concatenating the stored ID. Only the first row is read,
            ' although up to 200 are allowed.
            theRS = EA.EAGet("GroupAssignments", "*", theRestriction, 200, "GroupAssignmentID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If theRS.EOF = False Then
                ' dbid being non-empty is what makes a later Save call EAupdate instead of EASave.
                AssignmentID.Text = tempID
                dbid.Text = tempID

                ' Each stored tier value overwrites the text of the placeholder at index 0 and
                ' selects it. No separate Value was given when the item was added, so the item's
                ' Value follows the new text, which the cascade handlers read. The extra "" entry
                ' lets the user move the selection off the loaded value.
                If IsDBNull(theRS.Fields("AssignProduct").Value) = False Then
                    Product.Items(0).Text = theRS.Fields("AssignProduct").Value
                    Product.SelectedIndex = 0
                    Product.Items.Add("")
                End If

                If IsDBNull(theRS.Fields("AssignVersion").Value) = False Then
                    Version.Items(0).Text = theRS.Fields("AssignVersion").Value
                    Version.SelectedIndex = 0
                    Version.Items.Add("")
                End If

                If IsDBNull(theRS.Fields("AssignPlatform").Value) = False Then
                    Platform.Items(0).Text = theRS.Fields("AssignPlatform").Value
                    Platform.SelectedIndex = 0
                    Platform.Items.Add("")
                End If

                If IsDBNull(theRS.Fields("AssignDatabase").Value) = False Then
                    Database.Items(0).Text = theRS.Fields("AssignDatabase").Value
                    Database.SelectedIndex = 0
                    Database.Items.Add("")
                End If

                ' The stored group name overwrites the " " placeholder in the group list, so that
                ' name can appear both at index 0 and in its normal sorted place.
                If IsDBNull(theRS.Fields("GroupName").Value) = False Then
                    AssignToGroup.Items(0).Text = theRS.Fields("GroupName").Value
                    AssignToGroup.SelectedIndex = 0
                End If

                ' The stored module overwrites the blank first module entry. For example, a stored
                ' "Change" yields a list of "Change", "Incident", "Problem", "KnownError",
                ' "Change", …, with index 0 selected. ClearGroupAssignmentInfo_Click later
                ' restores the blank text.
                If IsDBNull(theRS.Fields("EAModule").Value) = False Then
                    EAModule.Items(0).Text = theRS.Fields("EAModule").Value
                    EAModule.SelectedIndex = 0
                End If

                Dim tempModule As String

                ' Collapses the module to the product catalogue it uses: Problem, KnownError and
                ' Incident use "Incident"; Change and Task use "Change"; Requisition uses itself.
                ' Any other module, including blank, leaves "".
                tempModule = ""
                If EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "Incident" Then
                    tempModule = "Incident"
                End If

                If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
                    tempModule = "Change"
                End If

                If EAModule.SelectedItem.Text = "Requisition" Then
                    tempModule = "Requisition"
                End If

                'Load the Product table list based on the Module
                bizObject = CreateObject("EasyAccess.biz")
                ' Products for the module are appended after the loaded product and the "" entry,
                ' so the stored value stays selected at index 0.
                RS = bizObject.getProductList(tempModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' Sort is set before moving to the first row so the loop walks in product order.
                ' Null product names are skipped.
                RS.Sort = "Product ASC"
                If RS.EOF = False Then RS.MoveFirst()

                Do While RS.EOF = False
                    If IsDBNull(RS.Fields("Product").Value) = False Then
                        Product.Items.Add(New ListItem(RS.Fields("Product").Value, RS.Fields("Product").Value))
                    End If
                    RS.MoveNext()
                Loop
                RS.Close()
                bizObject = Nothing
                'End of Module & Product sort
            End If
            theRS.Close()
            EA = Nothing
        End If

        ' Restores the page the user was on before a redirect. It must be set before BindData so
        ' the bound slice matches.
        If IsNothing(Session("GroupAssignmentsPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("GroupAssignmentsPageIndex")
        End If

        ' Bound on every request, including postbacks. The grid's columns are rebuilt in BindData
        ' rather than restored from view state.
        BindData()

        ' Holds the row index within the current page, not a record ID. For example, clicking the
        ' third row of any page stores 2, and the highlight is applied only after binding, once
        ' the grid has rows.
        If IsNothing(Session("HighlightedGroupAssignmentID")) = False Then
            DataGrid1.SelectedIndex = Session("HighlightedGroupAssignmentID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            SaveGroupAssignment.Text = "Modify Group Assignment"
        End If

' This label is also reached by falling through after a normal run, and then Err.Number is 0, so
' no message appears.
ErrorHandler:
        ' Response.Redirect ends the request by raising ThreadAbortException. That exception is
        ' excluded so a redirect above is not reported as a load failure.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The page could not be loaded.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub

    ''' <summary>
    ''' Any highlight is dropped when the page changes, because the stored row index would point to
    ''' a different record on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Remove followed by Add replaces the entry. The same pattern is used for every session
        ' key in this class.
        Session.Remove("GroupAssignmentsPageIndex")
        Session.Add("GroupAssignmentsPageIndex", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedGroupAssignmentID")
        BindData()

    End Sub

    ''' <summary>
    ''' Acts only on the command name that BindData assigns to the ID button column. The row's key
    ''' comes from DataKeys at that row's index.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim GroupID As String

        If e.CommandName = "GroupAssignmentID_Click" Then
            'Get the GroupAssignmentID for this row selected that was clicked.
            GroupID = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' Stores the row index for highlighting, the record ID for loading and the current
            ' page. The redirect then makes Page_Load treat the request as a first load, which is
            ' the only case where the record lock is read.
            Session.Remove("HighlightedGroupAssignmentID")
            Session.Add("HighlightedGroupAssignmentID", e.Item.ItemIndex)
            Session.Remove("RecordLockGroupAssignmentID")
            Session.Add("RecordLockGroupAssignmentID", GroupID)
            Session.Remove("GroupAssignmentsPageIndex")
            Session.Add("GroupAssignmentsPageIndex", DataGrid1.CurrentPageIndex)
            Response.Redirect("GroupAssignments.aspx")
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the grid each time from the session search restriction. Callers set
    ''' CurrentPageIndex first, because the label text and the row range are computed from it.
    ''' </summary>
    Sub BindData()

        Dim EA As Object

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx")
        End If

        ' "1=1" matches every row. Search_Click also uses it when no field is filled in, and
        ' ClearGroupAssignmentInfo_Click removes the key so that it applies again.
        If IsNothing(Session("GroupAssignmentsSearchCriteria")) Then
            Session.Add("GroupAssignmentsSearchCriteria", "1=1")
        End If

        Dim objCon As System.Data.OleDb.OleDbDataAdapter
        Dim objDS As System.Data.DataSet
        Dim theRS As New ADODB.Recordset
        Dim ViewState2 As Object
        Dim LowerNum, UpperNum As Integer

        EA = CreateObject("EasyAccess.biz")
        ' Reads at most 99999 rows ordered by module. Paging then happens in the DataGrid over
        ' this full result.
        theRS = EA.EAGet("GroupAssignments", "*", Session("GroupAssignmentsSearchCriteria"), 99999, "EAModule Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The total row count is captured before Fill reads the recordset, and is used for the "of
        ' N" part of the label.
        ViewState2 = theRS.RecordCount

        objCon = New System.Data.OleDb.OleDbDataAdapter
        objDS = New System.Data.DataSet
        ' OleDbDataAdapter's Fill overload for an ADO Recordset copies its rows into a DataTable
        ' named "Results", which the grid binds to as Tables(0).
        objCon.Fill(objDS, theRS, "Results")

        ' Columns are cleared and re-added on every call, so repeated binds do not duplicate them.
        ' The ID column's CommandName must match the check in DataGrid1_Click.
        DataGrid1.Columns.Clear()
        Dim ButtonColumn As New ButtonColumn()
        ButtonColumn.HeaderText = "ID"
        ButtonColumn.DataTextField = "GroupAssignmentID"
        ButtonColumn.CommandName = "GroupAssignmentID_Click"
        ButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonColumn)

        Dim Column7 As New BoundColumn
        Column7.HeaderText = "EAModule"
        Column7.DataField = "EAModule"
        DataGrid1.Columns.Add(Column7)

        Dim Column6 As New BoundColumn
        Column6.HeaderText = "Tier1"
        Column6.DataField = "AssignProduct"
        DataGrid1.Columns.Add(Column6)

        Dim Column11 As New BoundColumn
        Column11.HeaderText = "Tier2"
        Column11.DataField = "AssignVersion"
        DataGrid1.Columns.Add(Column11)

        Dim Column8 As New BoundColumn
        Column8.HeaderText = "Tier3"
        Column8.DataField = "AssignPlatform"
        DataGrid1.Columns.Add(Column8)

        Dim Column9 As New BoundColumn
        Column9.HeaderText = "Tier4"
        Column9.DataField = "AssignDatabase"
        DataGrid1.Columns.Add(Column9)

        Dim Column1 As New BoundColumn
        Column1.HeaderText = "GroupName"
        Column1.DataField = "GroupName"
        DataGrid1.Columns.Add(Column1)

        ' Binding a DataTable lets the DataGrid page over the rows itself, using CurrentPageIndex.
        DataGrid1.DataSource = objDS.Tables(0)
        DataGrid1.DataBind()

        ' With no matching rows, the grid and the page label are hidden and the count text is
        ' blanked.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        Else
            PageLabel1.Text = "Viewing Page " & DataGrid1.CurrentPageIndex + 1 & " of " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            ' The arithmetic uses 20 rows per page. For example, CurrentPageIndex 2 gives (3 × 20)
            ' − 19 = 41, and a full page of 20 items gives UpperNum 60, so the text reads
            ' "Displaying 41-60 of N".
            LowerNum = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            UpperNum = LowerNum + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = "Displaying " & LowerNum & "-" & UpperNum & " of " & ViewState2 & " Group Assignments Found"
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        objCon.Dispose()
        EA = Nothing

' Errors simply end binding silently when tracing is "False".
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Navigation handlers below only redirect, or set a session flag and redirect, and they have
    ''' no other effect on this page's state.
    ''' </summary>
    Private Sub Agents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("Agents.aspx")

    End Sub


    Private Sub Groups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups.Click

        Response.Redirect("Groups.aspx")

    End Sub

    Private Sub GroupAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Response.Redirect("GroupAssignments.aspx")

    End Sub


    Private Sub AgentAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgentAssignments.Click

        Response.Redirect("agentassignments.aspx")


    End Sub

    Private Sub Notifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notifications.Click


        Response.Redirect("notifications.aspx")


    End Sub

    Private Sub Escalations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Escalations.Click

        Response.Redirect("escalations.aspx")


    End Sub


    Private Sub Auditing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Auditing.Click

        Response.Redirect("auditing.aspx")

    End Sub


    Private Sub Categorizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Categorizations.Click

        Response.Redirect("Categorization.aspx")

    End Sub

    ''' <summary>
    ''' First step of the tier cascade. Choosing a Tier1 product resets Tier2–Tier4 to the
    ''' placeholder alone and then loads the versions for that product.
    ''' </summary>
    Private Sub Product_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Product.SelectedIndexChanged

        Dim theModule As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bizObject As Object
        Dim theRS As New ADODB.Recordset
        Dim theArgs(4)
        ' Single quotes are doubled before the value is passed on, so "A'B" becomes "A''B".
        Dim theProduct As String = Replace(Product.SelectedItem.Value, "'", "''")

        Version.Items.Clear()
        Version.Items.Add(" ")

        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        ' Choosing the " " placeholder trims to empty, so only the clearing above happens and no
        ' versions are fetched.
        If Trim(theProduct) <> "" Then

            ' Same module-to-catalogue mapping as in Page_Load. An unmatched module leaves
            ' theModule as Nothing.
            If EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "Incident" Then
                theModule = "Incident"
            End If

            If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
                theModule = "Change"
            End If

            If EAModule.SelectedItem.Text = "Requisition" Then
                theModule = "Requisition"
            End If

            bizObject = CreateObject("EasyAccess.biz")
            theRS = bizObject.getVersionList(theModule, theProduct, Session("LoginType"), Session("LoginID"), Session.SessionID)

            If theRS.EOF = False Then
                theRS.MoveFirst()
            End If

            ' Null versions are skipped, and each version is added with its text as its value.
            Do While theRS.EOF = False
                If IsDBNull(theRS.Fields("Version").Value) = False Then
                    Version.Items.Add(theRS.Fields("Version").Value)
                End If
                theRS.MoveNext()
            Loop
            theRS.Close()
            bizObject = Nothing
        End If

ErrorHandler:

    End Sub


    ''' <summary>
    ''' Second cascade step. It passes the selected product and version as an argument array and
    ''' loads the platforms for them, resetting Platform and Database first.
    ''' </summary>
    Private Sub Version_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Version.SelectedIndexChanged

        Dim theModule As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim bizObject As Object
        Dim theRS As ADODB.Recordset
        Dim theArgs(4)

        theRS = New ADODB.Recordset

        ' A tier left on the " " placeholder leaves its array slot unset, rather than passing the
        ' space.
        If Product.SelectedItem.Value <> " " Then
            theArgs(0) = Replace(Product.SelectedItem.Value, "'", "''")
        End If

        If Version.SelectedItem.Value <> " " Then
            theArgs(1) = Replace(Version.SelectedItem.Value, "'", "''")
        End If

        ' Slots 2 and 3 (platform and database) are passed as a single space because those levels
        ' are not yet chosen.
        theArgs(2) = " "
        theArgs(3) = " "

        If EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "Incident" Then
            theModule = "Incident"
        End If

        If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
            theModule = "Change"
        End If

        If EAModule.SelectedItem.Text = "Requisition" Then
            theModule = "Requisition"
        End If

        bizObject = CreateObject("EasyAccess.biz")
        ' Slot 4 of the five-element array stays unset.
        theRS = bizObject.getPlatformList(theModule, theArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Whether or not rows come back, Platform and Database end up reset to the placeholder.
        ' The early exit just skips the empty loop.
        If theRS.EOF = True Then
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")
            theRS.Close()
            bizObject = Nothing
            Exit Sub
        End If

        Platform.Items.Clear()
        Platform.Items.Add(" ")
        Database.Items.Clear()
        Database.Items.Add(" ")

        If theRS.EOF = False Then
            theRS.MoveFirst()
        End If

        Do While theRS.EOF = False
            If IsDBNull(theRS.Fields("Platform").Value) = False Then
                Platform.Items.Add(theRS.Fields("Platform").Value)
            End If
            theRS.MoveNext()
        Loop
        theRS.Close()
        bizObject = Nothing

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Third cascade step. It passes product, version and platform and loads Tier4 from the "DB"
    ''' column.
    ''' </summary>
    Private Sub Platform_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Platform.SelectedIndexChanged

        Dim theModule As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx")
        End If

        Dim bizObject As Object
        Dim theRS As ADODB.Recordset
        Dim theArgs(4)

        theRS = New ADODB.Recordset

        ' Unlike the version handler, the placeholder values are passed as-is here, quote-doubled,
        ' and slot 3 is an empty string.
        theArgs(0) = Replace(Product.SelectedItem.Value, "'", "''")
        theArgs(1) = Replace(Version.SelectedItem.Value, "'", "''")
        theArgs(2) = Replace(Platform.SelectedItem.Value, "'", "''")
        theArgs(3) = ""

        If EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "Incident" Then
            theModule = "Incident"
        End If

        If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
            theModule = "Change"
        End If

        If EAModule.SelectedItem.Text = "Requisition" Then
            theModule = "Requisition"
        End If

        bizObject = CreateObject("EasyAccess.biz")
        ' An empty result leaves Database with only the placeholder.
        theRS = bizObject.getDatabaseList(theModule, theArgs, Session("LoginType"), Session("LoginID"), Session.SessionID)

        If theRS.EOF = True Then
            Database.Items.Clear()
            Database.Items.Add(" ")
            theRS.Close()
            bizObject = Nothing
            Exit Sub
        End If

        Database.Items.Clear()
        Database.Items.Add(" ")

        If theRS.EOF = False Then
            theRS.MoveFirst()
        End If

        Do While theRS.EOF = False
            If IsDBNull(theRS.Fields("DB").Value) = False Then
                Database.Items.Add(theRS.Fields("DB").Value)
            End If
            theRS.MoveNext()
        Loop
        theRS.Close()
        bizObject = Nothing

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Saves the form as one assignment, inserting when dbid is empty and updating the record whose
    ''' ID dbid holds otherwise. After an insert, dbid keeps the new ID, so saving again updates the
    ''' same record.
    ''' </summary>
    Private Sub SaveGroupAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveGroupAssignment.Click

        ' The admin check comes before the handler is installed, so a non-admin post does nothing.
        If Session("IsAdmin") = False Then
            Exit Sub
        End If

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' Validation order: a module, then Tier1, then a group. Only the first missing item is
        ' reported.
        If EAModule.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Module this Group Assignment is for. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Product.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please enter the Tier 1. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A group name is required, while Tier2–Tier4 may be left on the placeholder and are saved
        ' as empty strings.
        If IsNothing(AssignToGroup.SelectedItem) OrElse AssignToGroup.SelectedItem.Text = " " Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select the Group to Assign. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim EA As Object
        Dim UserID As String
        ' Only slots 0–5 of the 256-element array are filled. Each slot is a complete "Column =
        ' 'value'" assignment with single quotes doubled.
        Dim theValues(255), outID, EANumber As Object

        ' Product text is used without a placeholder test because the " " case has already been
        ' rejected above.
        theValues(0) = "AssignProduct = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"

        ' A placeholder tier is written as an empty string, so a record saved without Tier2 has
        ' AssignVersion = ''.
        If IsNothing(Version.SelectedItem) = False AndAlso Version.SelectedItem.Text <> " " Then
            theValues(1) = "AssignVersion = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
        Else
            theValues(1) = "AssignVersion = ''"
        End If

        If IsNothing(Platform.SelectedItem) = False AndAlso Platform.SelectedItem.Text <> " " Then
            theValues(2) = "AssignPlatform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
        Else
            theValues(2) = "AssignPlatform = ''"
        End If

        If IsNothing(Database.SelectedItem) = False AndAlso Database.SelectedItem.Text <> " " Then
            theValues(3) = "AssignDatabase = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
        Else
            theValues(3) = "AssignDatabase = ''"
        End If

        If IsNothing(AssignToGroup.SelectedItem) = False AndAlso AssignToGroup.SelectedItem.Text <> " " Then
            theValues(4) = "GroupName = '" & Replace(AssignToGroup.SelectedItem.Text, "'", "''") & "'"
        Else
            theValues(4) = "GroupName = ''"
        End If

        If IsNothing(EAModule.SelectedItem) = False AndAlso EAModule.SelectedItem.Text <> "" Then
            theValues(5) = "EAModule = '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "'"
        Else
            theValues(5) = "EAModule = ''"
        End If

        EA = CreateObject("EasyAccess.biz")

        ' An empty dbid means no record was loaded or saved in this form, so a new record is
        ' created.
        If dbid.Text = "" Then

            ' The ID returned by EASave is kept in dbid so later Save and Delete clicks act on the
            ' new record.
            outID = EA.EASave("GroupAssignments", "GroupAssignmentID", theValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            dbid.Text = outID
        Else

            ' Val turns the stored text into a number for the restriction. For example, "42" gives
            ' "GroupAssignmentID = 42".
            EANumber = dbid.Text
            UserID = Session("LoginID")

            outID = EA.EAupdate(EANumber, "GroupAssignments", "GroupAssignmentID = " & Val(EANumber), UserID, theValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        EA = Nothing
        ' The grid is rebound so the saved row shows at once. The buttons are then switched to
        ' modify mode and any pending delete confirmation is cancelled.
        BindData()
        SaveGroupAssignment.Text = "Modify Group Assignment"
        DeleteGroupAssignment.Enabled = True
        DeleteGroupAssignment.Text = "Delete Group Assignment"
        Yes.Enabled = False
        No.Enabled = False

ErrorHandler:
        If Err.Number <> 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Group Assignment could not be saved.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        End If

    End Sub


    ''' <summary>
    ''' Resets the form to a blank new assignment and clears the filter, then redirects so Page_Load
    ''' runs a first load without a record lock.
    ''' </summary>
    Private Sub ClearGroupAssignmentInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearGroupAssignmentInfo.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        Dim theRS As New ADODB.Recordset

        ' Emptying dbid makes the next Save insert instead of update.
        dbid.Text = ""
        AssignmentID.Text = ""
        ' Undoes the text overwrite Page_Load applied to the first group entry when a record was
        ' loaded.
        AssignToGroup.Items(0).Text = " "
        ' Selects index 0 and blanks its text, which restores the "" module entry that Page_Load
        ' may have replaced with a stored module.
        EAModule.SelectedIndex = 0
        EAModule.SelectedItem.Text = ""
        Product.Items.Clear()
        Product.Items.Add(" ")
        SaveGroupAssignment.Text = "Save Group Assignment"

        Version.Items.Clear()
        Version.Items.Add(" ")

        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        ' Removing the record lock keeps the redirected load from refilling the form. Resetting
        ' the page to 0 and removing the search restriction make BindData list all rows from the
        ' first page.
        Session.Remove("HighlightedGroupAssignmentID")
        Session.Remove("RecordLockGroupAssignmentID")
        Session.Remove("GroupAssignmentsPageIndex")
        Session.Add("GroupAssignmentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("GroupAssignmentsSearchCriteria")
        ' The redirect ends the request here, so the handler's label below is reached only on
        ' error.
        Response.Redirect("GroupAssignments.aspx")


ErrorHandler:

    End Sub

    ''' <summary>
    ''' Second step of the delete. It deletes the record identified by dbid, then clears every
    ''' session key tied to it and reloads the page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("IsAdmin") = False Then
            Exit Sub
        End If

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim theResult As Object
        Dim EA As Object

        EA = CreateObject("EasyAccess.biz")
        ' Val of dbid builds a numeric restriction. The Delete button has already refused an empty
        ' dbid before enabling Yes.
        theResult = EA.EADelete("GroupAssignments", "GroupAssignmentID = " & Val(dbid.Text), Session("LoginType"), Session("LoginID"), Session.SessionID)
        EA = Nothing
        DeleteGroupAssignment.Text = "Delete Group Assignment"
        DeleteGroupAssignment.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        SaveGroupAssignment.Text = "Save Group Assignment"
        ' Highlight and lock are cleared because the deleted row no longer exists and the row
        ' indexes on the page shift.
        Session.Remove("HighlightedGroupAssignmentID")
        Session.Remove("RecordLockGroupAssignmentID")
        Session.Remove("GroupAssignmentsPageIndex")
        Session.Add("GroupAssignmentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Response.Redirect("GroupAssignments.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Cancels the pending delete by restoring the Delete button and disabling the confirm pair.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        DeleteGroupAssignment.Text = "Delete Group Assignment"
        DeleteGroupAssignment.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

    End Sub

    ''' <summary>
    ''' First step of the delete. It only arms the Yes and No buttons, and nothing is deleted until
    ''' Yes_Click runs.
    ''' </summary>
    Private Sub DeleteGroupAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteGroupAssignment.Click

        ' dbid is empty until a grid row has been loaded or a new record saved.
        If dbid.Text = "" Or IsNothing(dbid.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Group to delete.  "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            DeleteGroupAssignment.Text = "Are you sure?"
            DeleteGroupAssignment.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Abandoning the session drops every session key this page uses before returning to login.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        'Kill the session data.
        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Returns True unless the login ID's stored status says "Logged Out". It checks the Agents
    ''' table first and falls back to LDAPLogin only when no agent row matches.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim EA As Object
        Dim theRS As ADODB.Recordset
        Dim AgentID As String

        ' The login ID is quote-doubled because it is concatenated into the restriction below.
        AgentID = Replace(Session("LoginID"), "'", "''")

        EA = CreateObject("EasyAccess.biz")
        ' At most one row is requested, since only its Status matters.
        theRS = EA.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' No agent row: the result defaults to False and the LDAPLogin table is tried with the
        ' same ID.
        If theRS.EOF = True Then
            StillLoggedIn = False
            theRS.Close()
            EA = Nothing

            EA = CreateObject("EasyAccess.biz")
            ' In this LDAP branch a null status counts as logged in. Only a missing row or "Logged
            ' Out" gives False.
            theRS = EA.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If theRS.EOF = True Then
                StillLoggedIn = False
            Else
                If Not IsDBNull(theRS.Fields("Status").Value) AndAlso theRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            ' In the agent branch, a null status counts as logged out.
            theRS.MoveFirst()

            If IsDBNull(theRS.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                If theRS.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        theRS.Close()
        EA = Nothing

ErrorHandler:
        ' Any failure while checking, when tracing is "False", sends the user to the login page
        ' instead of returning a result.
        If Err.Number <> 0 Then
            Response.Redirect("Login.aspx")
        End If

    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    ''' <summary>
    ''' The session flag is set before redirecting to Search.aspx, which reads it on arrival.
    ''' </summary>
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click


        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")

    End Sub

    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")

    End Sub

    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewIncident.Click

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")

    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub Agent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent.Click

        Response.Redirect("Agents.aspx")

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        Response.Redirect("ChangePassword.aspx")

    End Sub

    Private Sub AdministratorConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministratorConsole.Click


        Response.Redirect("AdministratorConsole.aspx")

    End Sub

    ''' <summary>
    ''' Changing the module reloads the Tier1 products for its catalogue and resets Tier2–Tier4, so
    ''' a cascade always starts from the module.
    ''' </summary>
    Private Sub EAModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EAModule.SelectedIndexChanged

        Dim theModule As String

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim bizObject As Object
        Dim theRS As New ADODB.Recordset

        ' The product list is reset before the lookup, so an empty result still leaves just the
        ' placeholder.
        Product.Items.Clear()
        Product.Items.Add(" ")

        ' Same mapping as elsewhere. Choosing the blank module leaves theModule as Nothing for the
        ' product lookup.
        If EAModule.SelectedItem.Text = "Problem" Or EAModule.SelectedItem.Text = "KnownError" Or EAModule.SelectedItem.Text = "Incident" Then
            theModule = "Incident"
        End If

        If EAModule.SelectedItem.Text = "Change" Or EAModule.SelectedItem.Text = "Task" Then
            theModule = "Change"
        End If

        If EAModule.SelectedItem.Text = "Requisition" Then
            theModule = "Requisition"
        End If

        'Load the Product table list based on the Module
        bizObject = CreateObject("EasyAccess.biz")

        ' Products come back for the mapped catalogue, so for example Problem and KnownError show
        ' the same products as Incident.
        theRS = bizObject.getProductList(theModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' With no products, the lower tiers are cleared and the record lock is dropped, as on the
        ' normal path below.
        If theRS.EOF = True Then
            Version.Items.Clear()
            Version.Items.Add(" ")
            Platform.Items.Clear()
            Platform.Items.Add(" ")
            Database.Items.Clear()
            Database.Items.Add(" ")
            Session.Remove("RecordLockGroupAssignmentID")
            theRS.Close()
            bizObject = Nothing
            Exit Sub
        End If

        ' Sorted by product before the first row is read, and null names are skipped.
        theRS.Sort = "Product ASC"
        theRS.MoveFirst()

        Do While theRS.EOF = False
            If IsDBNull(theRS.Fields("Product").Value) = False Then
                Product.Items.Add(New ListItem(theRS.Fields("Product").Value, theRS.Fields("Product").Value))
            End If
            theRS.MoveNext()
        Loop
        theRS.Close()
        bizObject = Nothing
        'End of Module & Product sort

        Version.Items.Clear()
        ' Lower tiers are reset only after products load, so nothing stale from the previous
        ' module stays selectable.
        Version.Items.Add(" ")

        Platform.Items.Clear()
        Platform.Items.Add(" ")

        Database.Items.Clear()
        Database.Items.Add(" ")

        ' Removing the lock means a later first load of the page does not refill the form from the
        ' record chosen before the module change.
        Session.Remove("RecordLockGroupAssignmentID")

ErrorHandler:

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub

    ''' <summary>
    ''' Builds an AND-joined restriction from every filled field, saves it in session and rebinds
    ''' from the first page. For example, module "Incident" and product "A'B" give "EAModule Like
    ''' 'Incident%' And AssignProduct = 'A''B'".
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click

        Dim theCriteria As String

        If Session("IsAdmin") = False Then
            Exit Sub
        End If


        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' The module is matched as a prefix with Like, while every other field must match exactly.
        If IsNothing(EAModule.SelectedItem) = False Then
            If Trim(EAModule.SelectedItem.Text) <> "" Then
                theCriteria = "EAModule Like '" & Replace(EAModule.SelectedItem.Text, "'", "''") & "%'"
            End If
        End If

        ' Trim turns the " " placeholder into "", so tiers left on the placeholder add no
        ' condition.
        If IsNothing(Product.SelectedItem) = False Then
            If Trim(Product.SelectedItem.Text) <> "" Then
                ' An empty criteria string means no condition exists yet, so no " And " is placed
                ' in front of the first one.
                If Len(theCriteria) < 1 Then
                    theCriteria = "AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "'"
                Else
                    theCriteria = theCriteria & " And AssignProduct = '" & Trim(Replace(Product.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If IsNothing(Version.SelectedItem) = False Then
            If Trim(Version.SelectedItem.Text) <> "" Then
                If Len(theCriteria) < 1 Then
                    theCriteria = "AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "'"
                Else
                    theCriteria = theCriteria & " And AssignVersion = '" & Trim(Replace(Version.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If IsNothing(Platform.SelectedItem) = False Then
            If Trim(Platform.SelectedItem.Text) <> "" Then
                If Len(theCriteria) < 1 Then
                    theCriteria = "AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "'"
                Else
                    theCriteria = theCriteria & " And AssignPlatform = '" & Trim(Replace(Platform.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If IsNothing(Database.SelectedItem) = False Then
            If Trim(Database.SelectedItem.Text) <> "" Then
                If Len(theCriteria) < 1 Then
                    theCriteria = "AssignDatabase = '" & Trim(Replace(Database.SelectedItem.Text, "'", "''")) & "'"
                Else
                    theCriteria = theCriteria & " And AssignDatabase = '" & Trim(Replace(Database.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        If IsNothing(AssignToGroup.SelectedItem) = False Then
            If Trim(AssignToGroup.SelectedItem.Text) <> "" Then
                If Len(theCriteria) < 1 Then
                    theCriteria = "GroupName = '" & Trim(Replace(AssignToGroup.SelectedItem.Text, "'", "''")) & "'"
                Else
                    theCriteria = theCriteria & " And GroupName = '" & Trim(Replace(AssignToGroup.SelectedItem.Text, "'", "''")) & "'"
                End If
            End If
        End If

        ' With no fields chosen, "1=1" lists every assignment, the same as BindData's default.
        If Len(theCriteria) = 0 Then theCriteria = "1=1"

        ' The restriction is stored in session so later pagings and page loads keep the filter
        ' until Clear removes it.
        Session.Remove("GroupAssignmentsSearchCriteria")
        Session.Add("GroupAssignmentsSearchCriteria", theCriteria)
        Session.Remove("GroupAssignmentsPageIndex")
        Session.Remove("HighlightedGroupAssignmentID")
        ' The highlight and saved page are dropped because row indexes in the filtered result no
        ' longer match, and binding restarts at page 0.
        DataGrid1.CurrentPageIndex = 0
        BindData()

ErrorHandler:

    End Sub

End Class
