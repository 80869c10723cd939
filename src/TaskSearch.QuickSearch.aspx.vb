Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TaskSearch
    Inherits System.Web.UI.Page

    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        '********************************************************************************
        'Procedure:     QuickSearch_Click(ByVal sender as System.Object, ByVal e as System.EventArgs)
        'Purpose:       Looks for task(s) based on search criteria.
        '********************************************************************************
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If
        Dim strCriteria As String
        Dim dtmDate As Date
        Dim CriteriaOK As Boolean = True
        Dim obj As Object, strSQL As String, strResult As String
        Dim strGreaterThanOrEqual As String, strLessThanOrEqual As String
        Dim decPriority As Decimal

        ' Starts empty, and each filter below checks for "" to decide whether it needs a leading "
        ' And ".
        strCriteria = ""

        '******************** Check validity of criteria
        If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
            strSQL = AdvancedSearchCriteria.Text & " and 1=2"
            'The "1=2" has been added; otherwise it will retrieve all the records from the Task table if no value is selected on the dropdown lists.

            obj = CreateObject("EasyAccess.biz")
            ' Because of AndAlso, CheckCriteria on the business object runs only when
            ' IsPlainCriteria accepts the text, and both must pass. The test query goes out with
            ' the user's login type, login ID and session ID.
            CriteriaOK = IsPlainCriteria(AdvancedSearchCriteria.Text) AndAlso obj.CheckCriteria("Task", strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If CriteriaOK = False Then
                ' The error is shown as a client-side VBScript MsgBox written into ErrorMessage.
                ' Leaving here keeps the previously stored criteria and results unchanged.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Advanced Search Criteria is invalid. Please use valid SQL Where-clause syntax."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        '******************** Make query
        If Not IsNothing(AdvancedSearchCriteria.Text) And Not Trim(AdvancedSearchCriteria.Text) = "" Then
            If Len(strCriteria) < 1 Then
                ' The free text is wrapped in parentheses so an Or inside it stays grouped and
                ' does not change how the And-ed dropdown filters below combine with it.
                ' strCriteria is still empty at this point, so this first branch is the one taken.
                strCriteria = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                strCriteria += " And (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        If Not IsNothing(Product.SelectedItem) Then
            If Not Trim(Product.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    ' Single quotes in the value are doubled so it stays one SQL string literal,
                    ' so it's becomes 'it''s'. The blank test reads the item's Text, but the
                    ' clause uses its Value.
                    strCriteria += " Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Version.SelectedItem) Then
            If Not Trim(Version.SelectedItem.Value) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Not Trim(Platform.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Not Trim(Database.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Priority.SelectedItem) Then
            If Not Trim(Priority.SelectedItem.Value) = "" Then
                ' Priority is parsed as an invariant-culture decimal and written back unquoted, so
                ' only a number reaches the clause. A value of " 2 " becomes " Priority = 2", and
                ' "1,000" is accepted and written as 1000.
                If Not Decimal.TryParse(Trim(Priority.SelectedItem.Value), NumberStyles.Number, CultureInfo.InvariantCulture, decPriority) Then
                    ' A non-numeric priority stops the search before anything is stored in
                    ' session.
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Priority is invalid."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
                If strCriteria = "" Then
                    strCriteria += " Priority = " & decPriority.ToString(CultureInfo.InvariantCulture)
                Else
                    strCriteria += " And Priority = " & decPriority.ToString(CultureInfo.InvariantCulture)
                End If
            End If
        End If

        If Not IsNothing(Risk.SelectedItem) Then
            If Not Trim(Risk.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Risk = '" & Replace(Risk.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Risk = '" & Replace(Risk.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Impact.SelectedItem) Then
            If Not Trim(Impact.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Status.SelectedItem) Then
            If Not Trim(Status.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Status = '" & Replace(Status.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(ImplementorGroup.SelectedItem) Then
            If Not Trim(ImplementorGroup.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " ImplementorGroup = '" & Replace(ImplementorGroup.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And ImplementorGroup = '" & Replace(ImplementorGroup.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Implementor.SelectedItem) Then
            If Not Trim(Implementor.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " Implementor = '" & Replace(Implementor.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And Implementor = '" & Replace(Implementor.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(ImplementorManager.SelectedItem) Then
            If Not Trim(ImplementorManager.SelectedItem.Text) = "" Then
                If strCriteria = "" Then
                    strCriteria += " ImplementorManager = '" & Replace(ImplementorManager.SelectedItem.Value, "'", "''") & "'"
                Else
                    strCriteria += " And ImplementorManager = '" & Replace(ImplementorManager.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        'Validating only when the user is typing the date in the textbox
        If Not IsNothing(SDate) AndAlso (Not IsDate(SDate.Text) And Not SDate.Text = "") Then

            ' The message is looked up in Application under a key made of the session's Language
            ' value followed by the English text. Because the key's literal already starts with a
            ' space, the two parts are separated by one space.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Both dates are validated before either is used, so the CDate calls below do not meet
        ' unparseable text. An empty box passes validation and is skipped later.
        If Not IsNothing(EDate) AndAlso (Not IsDate(EDate.Text) And Not EDate.Text = "") Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Completion Date is not a proper Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Date range type
        If Not IsNothing(SDate) Then
            If Not Trim(SDate.Text) = "" Then
                dtmDate = CDate(SDate.Text)
                ' The date is rebuilt as year-month-day with no zero padding, followed by
                ' midnight, so the start filter includes the whole chosen day.
                strResult = Year(dtmDate) & "-" & Month(dtmDate) & "-" & Day(dtmDate) & " 00:00:00"
                strGreaterThanOrEqual = strResult

                ' When no earlier filter exists, the date clause is added bare, without a leading
                ' " And " or parentheses.
                If strCriteria = "" Or strCriteria = "Not " Then
                    strCriteria += "StartDate >= '" & strGreaterThanOrEqual & "'"
                Else
                    strCriteria += " And (StartDate >= '" & strGreaterThanOrEqual & "')"
                End If
            End If
        End If

        'Date range type
        If Not IsNothing(EDate) Then
            If Not Trim(EDate.Text) = "" Then
                dtmDate = CDate(EDate.Text)
                ' The end-of-day time of 23:59:59 makes the completion filter include tasks
                ' completed at any whole second on the chosen day.
                strResult = Year(dtmDate) & "-" & Month(dtmDate) & "-" & Day(dtmDate) & " 23:59:59"
                strLessThanOrEqual = strResult

                If strCriteria = "" Or strCriteria = "Not " Then
                    strCriteria += "CompletionDate <= '" & strLessThanOrEqual & "'"
                Else
                    strCriteria += " And (CompletionDate <= '" & strLessThanOrEqual & "')"
                End If
            End If
        End If

        ' With no filters at all, "1=1" matches every task, and BindData still adds its own TaskID
        ' and permission conditions. BindData treats only criteria that begin with "1=2" as "no
        ' search yet", so an empty search shows results rather than a blank grid.
        If Len(Trim(strCriteria)) = 0 Then
            strCriteria = "1=1"
        End If
        '**************** Get SearchResults.
        Session.Remove("gbl_TaskSearchCriteriaString")
        ' Remove followed by Add replaces the value. BindData reads this key on every bind,
        ' including paging and sorting postbacks, so the last accepted search carries through
        ' them.
        Session.Add("gbl_TaskSearchCriteriaString", strCriteria)

        '*********************** Start paging stuff
        ' reset the page back to first page.
        Session.Remove("TaskSearchDatagridPage")
        ' The page index is reset so that a new result set, which may have fewer pages, is not
        ' opened at a page past its end. BindData restores CurrentPageIndex from this key before
        ' it binds.
        Session.Add("TaskSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        '*********************** End paging stuff

        BindData()
        ' Leaving here keeps the normal path from falling into Err_Handler.
        Exit Sub

Err_Handler:
        ' Double quotes are turned into single quotes, and CR and LF into spaces, so the error
        ' text stays a valid one-line VBScript string literal inside the MsgBox call.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Rebinds the grid for the criteria already stored in session. Before that it calls
    ''' SaveDirtyData and then requires Read permission on the "Change" module. The stored sort
    ''' direction is normalized along the way.
    ''' </summary>
    Public Sub PopulateTable()
        '********************************************************************************
        'Procedure:     PopulateTable()
        '********************************************************************************
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        SaveDirtyData()

        '*************** Check rights to see is user has read rights. Do not show record if the user does not have Read rights.
        If CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Change") = False Then
            'Display notification and exit sub
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have Change Read Permissions.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            ' Without that permission the grid is not rebound, and the user gets only the message.
            Exit Sub
        End If
        ' "Ascending" and "Descending" in gbl_TaskSortByOrder become "Asc" and "Desc". Any other
        ' value, including one that is already short, is left as it is.
        If Session("gbl_TaskSortByOrder") = "Ascending" Then
            Session.Remove("gbl_TaskSortByOrder")
            Session.Add("gbl_TaskSortByOrder", "Asc")
        End If
        If Session("gbl_TaskSortByOrder") = "Descending" Then
            Session.Remove("gbl_TaskSortByOrder")
            Session.Add("gbl_TaskSortByOrder", "Desc")
        End If

        BindData()

' The handler label is also reached on the normal path, and it does nothing either way.
Err_Handler:
    End Sub

    ''' <summary>
    ''' Resets every search input and hides the grid. For each dropdown that has a selection, it
    ''' selects the first item and then blanks that item's Text and Value, so the first entry
    ''' becomes an empty choice that QuickSearch_Click skips. The stored criteria string is left in
    ''' session.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        AdvancedSearchCriteria.Text = ""

        If Not IsNothing(Priority.SelectedItem) Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = ""
            Priority.SelectedItem.Value = ""
        End If

        If Not IsNothing(Product.SelectedItem) Then
            Product.SelectedIndex = 0
            Product.SelectedItem.Text = ""
            Product.SelectedItem.Value = ""
        End If
        If Not IsNothing(Version.SelectedItem) Then
            Version.SelectedIndex = 0
            Version.SelectedItem.Text = ""
            Version.SelectedItem.Value = ""
        End If
        If Not IsNothing(Platform.SelectedItem) Then
            Platform.SelectedIndex = 0
            Platform.SelectedItem.Text = ""
            Platform.SelectedItem.Value = ""
        End If
        If Not IsNothing(Database.SelectedItem) Then
            Database.SelectedIndex = 0
            Database.SelectedItem.Text = ""
            Database.SelectedItem.Value = ""
        End If

        If Not IsNothing(Risk.SelectedItem) Then
            Risk.SelectedIndex = 0
            Risk.SelectedItem.Text = ""
            Risk.SelectedItem.Value = ""
        End If
        If Not IsNothing(Impact.SelectedItem) Then
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = ""
            Impact.SelectedItem.Value = ""
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Status.SelectedIndex = 0
            Status.SelectedItem.Text = ""
            Status.SelectedItem.Value = ""
        End If

        If Not IsNothing(Implementor.SelectedItem) Then
            Implementor.SelectedIndex = 0
            Implementor.SelectedItem.Text = ""
            Implementor.SelectedItem.Value = ""
        End If

        If Not IsNothing(ImplementorManager.SelectedItem) Then
            ImplementorManager.SelectedIndex = 0
            ImplementorManager.SelectedItem.Text = ""
            ImplementorManager.SelectedItem.Value = ""
        End If

        If Not IsNothing(ImplementorGroup.SelectedItem) Then
            ImplementorGroup.SelectedIndex = 0
            ImplementorGroup.SelectedItem.Text = ""
            ImplementorGroup.SelectedItem.Value = ""
        End If
        SaveSrchCheckBox.Checked = False
        ' SortBy and SortOrder are reset without a null check, so each must hold at least one item
        ' or this line throws.
        SortBy.SelectedIndex = 0
        SortBy.SelectedItem.Text = ""

        SortOrder.SelectedIndex = 0
        SortOrder.SelectedItem.Text = ""
        SDate.Text = ""
        EDate.Text = ""

        ' Binding Nothing empties the grid before it is hidden.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False

        NumFoundLabel.Text = ""
        ' With the page key removed, a later BindData does not override CurrentPageIndex, which
        ' stays at the 0 set above.
        Session.Remove("TaskSearchDatagridPage")

    End Sub
    ''' <summary>
    ''' Asks the business object whether the user holds PermissionType on EAModule. For LDAP login
    ''' types, the agent ID sent is replaced by the login type string itself. When an error is
    ''' trapped, the function's default value of False is returned.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        '********************************************************************************
        'Procedure:     Function CheckPermissions(AgentID as String, PermissionType as String, EAModule as String) as boolean
        'Purpose:       Checks whether an agent has permissions to view or change a record.
        'Arguments:     AgentID = Assigned agent's ID
        '               PermissionType = View/Read or Change 
        '               EAModule = Task, Change, Activity or Report
        'Returns:       True/False 
        '********************************************************************************

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If
        Dim obj As Object, blnReturn As Boolean = False
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        obj = CreateObject("EasyAccess.biz")
        blnReturn = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Releases the business object reference once its answer is held in blnReturn.
        obj = Nothing
        CheckPermissions = blnReturn
Err_Handler:
    End Function

    ''' <summary>
    ''' Enables the record tabs only when the session holds a locked task under RecordLockTaskID.
    ''' With no lock, Worklogs, Attachments, Change, Audit and Associations are disabled.
    ''' </summary>
    Public Function SetLoginView()
        '********************************************************************************
        'Procedure:     Function SetLoginView() 
        'Purpose:       Enables or disables the tabs depending on whether a task record is locked.
        '********************************************************************************
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If
        If Session("RecordLockTaskID") Is Nothing Then

            Worklogs.Enabled = False
            Attachments.Enabled = False
            Me.Change.Enabled = False
            Me.Audit.Enabled = False
            Associations.Enabled = False
        Else
            Worklogs.Enabled = True
            Attachments.Enabled = True
            Me.Task.Enabled = True
            Me.Change.Enabled = True
            Me.Audit.Enabled = True
            Associations.Enabled = True
        End If
Err_Handler:
    End Function

    ''' <summary>
    ''' Handles a grid header click. Clicking the column already sorted flips the direction, while
    ''' clicking a different column keeps the current direction and only switches the column. For
    ''' example, TaskID Desc followed by a click on TaskID gives TaskID Asc, and a click on Status
    ''' then gives Status Asc.
    ''' </summary>
    Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If

        If Session("TaskSearchSortColumn") = e.SortExpression Then
            If Session("TaskSearchSortOrder") = "Desc" Then
                Session.Remove("TaskSearchSortOrder")
                Session.Add("TaskSearchSortOrder", "Asc")
            Else
                Session.Remove("TaskSearchSortOrder")
                Session.Add("TaskSearchSortOrder", "Desc")
            End If
        End If

        Session.Remove("TaskSearchSortColumn")
        Session.Add("TaskSearchSortColumn", e.SortExpression)
        ' The number stored here is the grid column that BindData shades as sorted. For a sort
        ' expression not listed below, the key stays removed and BindData restores it as 0.
        Session.Remove("TaskSearchSortColumnNumber")
        If Session("TaskSearchSortColumn") = "TaskID" Then
            Session.Add("TaskSearchSortColumnNumber", 0)
        End If
        If Session("TaskSearchSortColumn") = "Status" Then
            Session.Add("TaskSearchSortColumnNumber", 1)
        End If
        If Session("TaskSearchSortColumn") = "ContactID" Then
            Session.Add("TaskSearchSortColumnNumber", 2)
        End If
        If Session("TaskSearchSortColumn") = "Phone" Then
            Session.Add("TaskSearchSortColumnNumber", 3)
        End If
        If Session("TaskSearchSortColumn") = "Priority" Then
            Session.Add("TaskSearchSortColumnNumber", 4)
        End If
        If Session("TaskSearchSortColumn") = "ImplementorGroup" Then
            Session.Add("TaskSearchSortColumnNumber", 5)
        End If
        If Session("TaskSearchSortColumn") = "Implementor" Then
            Session.Add("TaskSearchSortColumnNumber", 6)
        End If
        BindData()
Err_Handler:
    End Sub

    ''' <summary>
    ''' The new page index goes into session, because BindData reads that key before binding and
    ''' would otherwise reset the page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("TaskSearchDatagridPage")
        Session.Add("TaskSearchDatagridPage", DataGrid1.CurrentPageIndex)

        BindData()
    End Sub


End Class
