' Handles the search side of a change-record page: it clears the search filters and results, sorts
' and pages the results grid, and opens a chosen change record. Search state lives in Session
' under ChangeSearch-prefixed keys, so the sort column and order, the grid page and the results
' timestamp carry across postbacks. Clearing removes these keys, while sorting and paging write
' them before calling BindData. Before opening a record, the session's results timestamp is
' compared with an application-wide database timestamp, and stale results are refreshed instead of
' opened. The chosen record's key reaches Change.aspx through Session, and SetLoginView enables
' the related tab buttons only once RecordLockChangeID exists in Session.
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports Microsoft.VisualBasic


Partial Public Class ChangeSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Compared in DataGrid1_Click with the application-wide submitter session ID to decide whether
    ''' stale results came from this session's own change.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' These control fields are bound by name to the page's server controls, and WithEvents lets
    ''' handlers attach to them through Handles clauses.
    ''' </summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AdvancedSearchCriteria As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SortBy As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortOrder As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SaveSrchCheckBox As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents EDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Change As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Tasks As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Database As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Platform As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Version As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Product As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SLA As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Impact As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Risk As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ChangeManager As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignedTo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignedToGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Finances As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreas As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ChangeID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AttributesList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ContactName As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusDropDownList As Global.System.Web.UI.WebControls.DropDownList

    ''' <summary>
    ''' Resets every search input, empties the results grid and the session search state, and
    ''' rebuilds the attribute list from the business layer so newly added attribute names appear.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        ' When tracing is off, any runtime error jumps to the empty label at the end and the
        ' handler ends silently. When tracing is on, no trap is set and errors propagate to the
        ' page; the other methods here follow the same pattern.
        If Session("Tracing") = "False" Then
            On Error GoTo SetErrorHandler
        End If

        Dim ObjectLayerAttributes As DataSet
        Dim ObjectLayerAttributesRows As DataRow

        'Clears all the search controls !!!
        AdvancedSearchCriteria.Text = ""

        ' Each list is touched only when it has a selected item, so empty lists are skipped.
        ' Otherwise the first entry is selected and its display text blanked, leaving an empty
        ' first choice on screen.
        If Not IsNothing(Priority.SelectedItem) Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = ""
            Priority.SelectedItem.Text = ""
        End If

        If Not IsNothing(Risk.SelectedItem) Then
            Risk.SelectedIndex = 0
            Risk.SelectedItem.Text = ""
            Risk.SelectedItem.Text = ""
        End If

        If Not IsNothing(Impact.SelectedItem) Then
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = ""
            Impact.SelectedItem.Text = ""
        End If
        'SCR14405 - US568
        If Not IsNothing(Product.SelectedItem) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = ""
            Product.SelectedItem.Text = ""
        End If

        If Not IsNothing(Version.SelectedItem) Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = ""
            Version.SelectedItem.Text = ""
        End If

        If Not IsNothing(Database.SelectedItem) Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = ""
            Database.SelectedItem.Text = ""
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = ""
            Platform.SelectedItem.Text = ""
        End If

        If Not IsNothing(AssignedTo.SelectedItem) Then
            AssignedTo.SelectedIndex = 0
            AssignedTo.SelectedItem.Text = ""
            AssignedTo.SelectedItem.Text = ""
        End If

        If Not IsNothing(SLA.SelectedItem) Then
            SLA.SelectedIndex = 0
            SLA.SelectedItem.Text = ""
            SLA.SelectedItem.Text = ""
        End If

        If Not IsNothing(ChangeManager.SelectedItem) Then
            ChangeManager.SelectedIndex = 0
            ChangeManager.SelectedItem.Text = ""
            ChangeManager.SelectedItem.Text = ""
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            AssignedToGroup.SelectedIndex = 0
            AssignedToGroup.SelectedItem.Text = ""
            AssignedToGroup.SelectedItem.Text = ""
        End If

        If Not IsNothing(StatusDropDownList.SelectedItem) Then
            StatusDropDownList.SelectedIndex = 0
            StatusDropDownList.SelectedItem.Text = ""
            StatusDropDownList.SelectedItem.Text = ""
        End If

        SaveSrchCheckBox.Checked = False
        SortBy.SelectedIndex = 0
        SortOrder.SelectedIndex = 0
        SDate.Text = ""
        'SCR 28960
        EDate.Text = ""

        'You must clear out the search Result datagrid and redo the
        ' page index so that there is no old data left over !!!
        DataGrid1.DataSource = Nothing
        ' Resetting the page index before DataBind keeps the grid from pointing at a page beyond
        ' the new, empty source.
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        'Bullet Proofing
        PageLabel1.Text = ""
        ' Hiding the pager label and the grid keeps an empty results area from showing until the
        ' next search binds data.
        PageLabel1.Visible = False
        DataGrid1.Visible = False

        NumFoundLabel.Text = ""

        ' Dropping the saved page means the next search starts from the first page rather than the
        ' one last viewed.
        Session.Remove("ChangeSearchDatagridPage")

        'Clears out the Search Criteria String
        Session.Remove("gbl_ChangeSearchCriteriaString")

        'US579
        Session.Remove("OpenChangeRedirect")
        ' Both redirect flags are stored as the string "False", not as a Boolean, so comparisons
        ' against them must use the string form.
        Session.Add("OpenChangeRedirect", "False")
        'US579
        Session.Remove("ApprovalRedirect")
        Session.Add("ApprovalRedirect", "False")

        'Clear and repopulate DDL controls
        AttributesList.Items.Clear()

        'Populate the Attributes list
        AttributesList.Items.Add(" ")

        ' The object is created by ProgID at run time, so its members are late bound and EASelect
        ' is resolved only when called.
        Dim objBizObjects = CreateObject("BizClass.NET")

        ' UNION merges predefined and user-defined attribute names for the Change module and drops
        ' duplicates. The merged set is ordered by the first query's column name, AttributeName,
        ' which is the column the loop reads.
        ObjectLayerAttributes = objBizObjects.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Change' union select Distinct Attribute from Attribute WHERE EAModule = 'Change'  ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' Each name becomes both the text and the value of an item, placed after the blank first
        ' entry added above.
        For Each ObjectLayerAttributesRows In ObjectLayerAttributes.Tables(0).Rows
            'Populate the attribute DDL
            'Add valuemember
            AttributesList.Items.Add(New ListItem(ObjectLayerAttributesRows.Item("AttributeName").ToString, ObjectLayerAttributesRows.Item("AttributeName").ToString))
        Next

        ObjectLayerAttributes.Dispose()
        objBizObjects = Nothing

        'Blank out the first item in the contact name DDL
        ContactName.SelectedIndex = 0
        ' ContactName keeps its list but has its first entry blanked in both text and value, so
        ' choosing it submits an empty value.
        ContactName.SelectedItem.Text = ""
        ContactName.SelectedItem.Value = ""

        Exit Sub

SetErrorHandler:

    End Sub

    ''' <summary>
    ''' Asks the business layer whether AgentID holds PermissionType in EAModule. For the two LDAP
    ''' login types, the agent ID is replaced by the login type itself, so all LDAP agents share one
    ''' permission check and all LDAP contacts share another. If an error is trapped before the
    ''' assignment, the function returns the Boolean default, False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo SetErrorHandler
        End If

        Dim strPermissions As Boolean

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objBiz = CreateObject("EasyAccess.biz")

        strPermissions = objBiz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        CheckPermissions = strPermissions

        objBiz = Nothing

        Exit Function
SetErrorHandler:

    End Function

    'Sets the loginview of either contact or customer
    Public Function SetLoginView()

        If Session("Tracing") = "False" Then
            On Error GoTo SetErrorHandler
        End If

        If (Session("LoginType") = "Contact") Then
        End If

        'US579
        'Disable the following tabs until a record has been selected
        If Session("RecordLockChangeID") Is Nothing Then
            'attributes
            ImpactedAreas.Enabled = False
            Attributes.Enabled = False
            'approvals
            Approvals.Enabled = False
            'tasks
            Tasks.Enabled = False
            'finances
            Finances.Enabled = False
            'associations
            Associations.Enabled = False
            'attachments
            Attachments.Enabled = False
            'worklogs
            Worklogs.Enabled = False
            'impacted areas
            ImpactedAreas.Enabled = False
            'Audit
            Audit.Enabled = False

        Else
            ' The Else branch enables the related-record tab buttons once Session holds
            ' RecordLockChangeID; without it, the branch above disables them all.
            ImpactedAreas.Enabled = True
            'attributes
            Attributes.Enabled = True
            'approvals
            Approvals.Enabled = True
            'tasks
            Tasks.Enabled = True
            'finances
            Finances.Enabled = True
            'associations
            Associations.Enabled = True
            'attachments
            Attachments.Enabled = True
            'worklogs
            Worklogs.Enabled = True
            'Audit
            Audit.Enabled = True

        End If

        Exit Function

SetErrorHandler:

    End Function

    ''' <summary>
    ''' Clicking the current sort column again flips ChangeSearchSortOrder from Desc to Asc, and any
    ''' other stored order, or none, becomes Desc. Clicking a different column keeps the existing
    ''' order and only changes the column. For example, Status Asc, then a click on Status, gives
    ''' Status Desc; a following click on Priority gives Priority Desc.
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo SetErrorHandler
        End If

        'this gets called everytime a sort option is selected 
        If Session("ChangeSearchSortColumn") = e.SortExpression Then
            If Session("ChangeSearchSortOrder") = "Desc" Then
                Session.Remove("ChangeSearchSortOrder")
                Session.Add("ChangeSearchSortOrder", "Asc")
            Else
                Session.Remove("ChangeSearchSortOrder")
                Session.Add("ChangeSearchSortOrder", "Desc")
            End If
        End If

        Session.Remove("ChangeSearchSortColumn")
        Session.Add("ChangeSearchSortColumn", e.SortExpression)

        ' The number is removed first so that an expression outside the seven known names leaves
        ' no stale column number; the known names map to 0 through 6.
        Session.Remove("ChangeSearchSortColumnNumber")

        'If the user clicks on a column header to sort, that column number will be added to the session object.
        If Session("ChangeSearchSortColumn") = "ChangeID" Then
            Session.Add("ChangeSearchSortColumnNumber", 0)
        End If
        If Session("ChangeSearchSortColumn") = "Status" Then
            Session.Add("ChangeSearchSortColumnNumber", 1)
        End If
        If Session("ChangeSearchSortColumn") = "ContactID" Then
            Session.Add("ChangeSearchSortColumnNumber", 2)
        End If
        If Session("ChangeSearchSortColumn") = "Phone" Then
            Session.Add("ChangeSearchSortColumnNumber", 3)
        End If
        If Session("ChangeSearchSortColumn") = "Priority" Then
            Session.Add("ChangeSearchSortColumnNumber", 4)
        End If
        If Session("ChangeSearchSortColumn") = "AssignedToGroup" Then
            Session.Add("ChangeSearchSortColumnNumber", 5)
        End If
        If Session("ChangeSearchSortColumn") = "AssignedTo" Then
            Session.Add("ChangeSearchSortColumnNumber", 6)
        End If

        BindData()

        Exit Sub

SetErrorHandler:

    End Sub

    ''' <summary>
    ''' Keeps the new page index in Session until a clear removes it, then rebinds. No error trap is
    ''' set here, so errors reach the page whatever the tracing setting.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'this gets called when a page link is clicked 
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ChangeSearchDatagridPage")
        Session.Add("ChangeSearchDatagridPage", DataGrid1.CurrentPageIndex)
        BindData()

    End Sub

    ''' <summary>
    ''' Handles a ChangeID_Click command from the results grid and opens the record only if the
    ''' results are at least as new as the last recorded database change.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo SetErrorHandler
        End If

        Dim RecordID As String

        Dim ChangeApplicationTimeStamp As Date = Application("ChangeDBTimestamp")

        If e.CommandName = "ChangeID_Click" Then

            ' DateDiff in seconds from the application timestamp to the session timestamp is
            ' negative when the results were loaded before the last change. For example, an
            ' application time of 10:00:05 and a results time of 10:00:00 give -5, so the results
            ' are stale; equal times give 0 and count as current.
            If (DateDiff(DateInterval.Second, ChangeApplicationTimeStamp, Session("ChangeSearchResultsTimestamp"))) < 0 Then

                'SCR 28000 remove direct call to changemanager and issue resulting out in notation.
                If CurrentSession.Equals(Application("ChangeSubmitterSessionID")) Then
                    'The last change came from this session, so the results are current for this user.
                    Session.Remove("ChangeSearchResultsTimestamp")
                    Session.Add("ChangeSearchResultsTimestamp", Now)
                    ' With the results timestamp now set to Now, the repeated call finds the
                    ' results current and goes on to open the record.
                    DataGrid1_Click(sender, e)
                Else
                    'Reload the datagrid with fresh data
                    BindData()
                    Session.Remove("ChangeSearchResultsTimestamp")
                    Session.Add("ChangeSearchResultsTimestamp", Now)
                    ' The message is looked up in Application state under a key made of the
                    ' session's language, a space and the English sentence.
                    NumFoundLabel.Text = Application(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                    Exit Sub
                End If
            Else
                'Clean up database records that are no longer needed.

                Call GoneOut()

                'SCR27801
                RecordID = DataGrid1.DataKeys(e.Item.ItemIndex)

                Call ClearDirtyData()

                ' RecordID, read from DataKeys at the clicked row's index within the shown page,
                ' reaches Change.aspx only through this session key, so the key must be set before
                ' the redirect.
                Session.Remove("RecordLockChangeIDTryAndGetLock")
                Session.Add("RecordLockChangeIDTryAndGetLock", RecordID)

                Response.Redirect("Change.aspx")

            End If
        End If

        Exit Sub

SetErrorHandler:
    End Sub


End Class
