Option Explicit On
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.web
Imports System.Web.Security.FormsAuthentication
Imports System.Web.mail


Partial Public Class KnownErrorSearch
    Inherits System.Web.UI.Page

    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NotOperator As System.Web.UI.WebControls.CheckBox
    Protected WithEvents PreSavedCriteria As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DeletePreSavedCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents KnownError As System.Web.UI.WebControls.Button
    Protected WithEvents LogicalOperator As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Manager As System.Web.UI.WebControls.DropDownList
    Protected WithEvents KnownErrorID As System.Web.UI.WebControls.TextBox
    Protected WithEvents CompanyDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Impact As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents AssignedTo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Priority As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Status As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssignToGroup As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Statusdropdownlist As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AdvancedSearchCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents SortBy As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortOrder As System.Web.UI.WebControls.DropDownList
    Protected WithEvents EDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents SDate As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Runs when the quick-search button is clicked. It validates the inputs, turns every filled-in
    ''' field into one SQL WHERE-clause string, and stores that string and the sort choices in
    ''' session. It then resets paging and calls PopulateTable. The error trap is installed only
    ''' when Session("Tracing") is the string "False"; with tracing on, run-time errors are not
    ''' caught here.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        If Session("Tracing") = "False" Then On Error GoTo TheEnd

        ' BEGIN: CHECK FOR COMMA OR PERIOD IN ID AS IT DOES NOT WORK IN SEARCH CRITERIA
        If InStr(KnownErrorID.Text, ".") > 0 Or InStr(KnownErrorID.Text, ",") > 0 Then
            ' The ID is rejected if it holds "." or ",". IsNumeric accepts values such as "1.5" or
            ' "1,000", which would not make a valid whole-number comparison in the criteria. The
            ' message text is looked up in Application state by the session language plus an
            ' English key, and is sent to the browser as a VBScript MsgBox through the
            ' ErrorMessage literal.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The KB Known Error ID must be numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' BEGIN: CHECK FOR NUMERIC IN NUMERIC FIELDS AS IT CRASHES APP IF NOT CONVERTIBLE TO NUMERIC
        If KnownErrorID.Text <> "" And IsNumeric(KnownErrorID.Text) = False Then
            ' A blank ID is allowed and simply adds no clause. Any other non-numeric ID stops the
            ' search before the ID is placed unquoted into the criteria.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & " " & Application.Item(Session("Language") & " The KB Known Error ID must be numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' BEGIN: CHECK THE ADVANCED SEARCH CRITERIA AGAINST THE KNOWN ERROR TABLE
        If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
            ' The advanced criteria are checked first, so an invalid clause aborts before any
            ' session state is changed.
            Dim TestCriteriaString As String

            Dim obj As Object
            ' Appending " and 1=2" makes the test query match no rows. CheckCriteria therefore
            ' only has to show that the clause parses against the KnownError table, without
            ' returning data.
            TestCriteriaString = AdvancedSearchCriteria.Text & " and 1=2"
            obj = CreateObject("EasyAccess.biz")
            ' OrElse means CheckCriteria is called only when IsPlainCriteria accepts the text. Its
            ' result is coerced with CBool, and anything other than True is treated as invalid.
            If Not IsPlainCriteria(AdvancedSearchCriteria.Text) OrElse CBool(obj.CheckCriteria("KnownError", TestCriteriaString, Session("LoginType"), Session("LoginID"), Session.SessionID)) <> True Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please specify valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Both redirect flags are reset to the string "False" for every new search, by removing
        ' the key and then re-adding it.
        Session.Remove("OpenKnownErrorRedirect")
        Session.Add("OpenKnownErrorRedirect", "False")

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")

        Dim SearchCriteriaString, LogicalOperatorString As String
        Dim StartDateTime, EndDateTime As DateTime
        Dim StartDate, EndDate As String
        ' The first radio item means And, and any other selection means Or. The operator is later
        ' padded with spaces on both sides, so the missing space before "Or" does not matter.
        If LogicalOperator.Items(0).Selected = True Then
            LogicalOperatorString = " And"
        Else
            LogicalOperatorString = "Or"
        End If

        ' With Not checked, the first clause gets the prefix "Not " and every joining operator
        ' becomes "And Not" or "Or Not", so each term is negated. For example, ID 5 and Priority 1
        ' with And give "Not KnownErrorID = 5 ... And Not ... Priority = 1".
        If NotOperator.Checked = True Then
            SearchCriteriaString = "Not "
            LogicalOperatorString = LogicalOperatorString & " Not "
        Else
            SearchCriteriaString = ""
        End If

        If Trim(KnownErrorID.Text) <> "" Then
            ' The ID is placed without quotes, which relies on the numeric checks above.
            SearchCriteriaString = SearchCriteriaString & "KnownErrorID = " & KnownErrorID.Text
        End If

        If Trim(Priority.SelectedItem.Value) <> "" Then
            ' A string that is "" or exactly "Not " means no clause has been added yet, so no
            ' joining operator is placed in front. Every later field repeats this test.
            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                ' Priority values are compared without quotes, as numbers.
                SearchCriteriaString = SearchCriteriaString & " Priority = " & Priority.SelectedItem.Value
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " Priority = " & Priority.SelectedItem.Value
            End If
        End If

        If Trim(AssignedTo.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                ' Text values are wrapped in single quotes, with embedded quotes doubled, so a
                ' name like O'Neil becomes 'O''Neil'.
                SearchCriteriaString = SearchCriteriaString & "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        If Trim(CompanyDropDown.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                SearchCriteriaString = SearchCriteriaString & "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        If Trim(AssignToGroup.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                SearchCriteriaString = SearchCriteriaString & "AssignedToGroup = '" & Replace(AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " AssignedToGroup = '" & Replace(AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        ' Impact and Manager use the item's display Text rather than its Value, and are
        ' null-checked because the list may have no selection.
        If Not IsNothing(Impact.SelectedItem) Then
            If Trim(Impact.SelectedItem.Text) <> "" Then
                If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                    SearchCriteriaString = SearchCriteriaString & "Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " Impact = '" & Replace(Impact.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Manager.SelectedItem) Then
            If Trim(Manager.SelectedItem.Text) <> "" Then
                If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                    SearchCriteriaString = SearchCriteriaString & "Manager = '" & Replace(Manager.SelectedItem.Text, "'", "''") & "'"
                Else
                    SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " Manager = '" & Replace(Manager.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        If Trim(Statusdropdownlist.SelectedItem.Value) <> "" Then
            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                SearchCriteriaString = SearchCriteriaString & "Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        ' Dates are handled only when at least one date box is filled. Each box must parse with
        ' IsDate or be empty.
        If SDate.Text <> "" Or EDate.Text <> "" Then
            'CheckingDates here
            '''''''''' CHECK TO MAKE SURE THAT SDate IS A DATE '''''''''''''''''''
            If Not IsNothing(SDate) Then
                If IsDate(SDate.Text) = False And SDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            If Not IsNothing(EDate) Then
                If IsDate(EDate.Text) = False And EDate.Text <> "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If

            'Set the default end date if not date entered in the form (to make the ending of the day rather than the beginning
            If IsNothing(EDate) Then
                ' If no end date is given, a fixed far-future default is used so the range is open
                ' at the top.
                EndDate = "2039-12-31 00:00:01"
            Else
                If EDate.Text = "" Then
                    EndDate = "2039-12-31 00:00:01"
                Else
                    EndDate = EDate.Text
                End If
            End If

            'Set the default start date if no date entered in the form (to make the begining of the day rather than the ending
            If IsNothing(SDate) Then
                ' If no start date is given, a fixed early default is used so the range is open at
                ' the bottom.
                StartDate = "1990-01-01 23:59:59:"
            Else
                If SDate.Text = "" Then
                    StartDate = "1990-01-01 23:59:59"
                Else
                    StartDate = SDate.Text
                End If
            End If

            ' Whatever time was chosen, the start becomes 00:00:01 and the end 23:59:59 of their
            ' days, so whole days are covered. The parts are joined without zero padding, so month
            ' 3 and day 5 come out as "-3-5".
            StartDateTime = CType(StartDate, Date)
            StartDate = Year(StartDateTime) & "-" & Month(StartDateTime) & "-" & Day(StartDateTime) & " 00:00:01"
            EndDateTime = CType(EndDate, Date)
            EndDate = Year(EndDateTime) & "-" & Month(EndDateTime) & "-" & Day(EndDateTime) & " 23:59:59"

            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                ' When the date range is the first clause, it is wrapped in parentheses. When it
                ' is appended after other clauses, it is added without them.
                SearchCriteriaString = SearchCriteriaString & "(CreateDate >= '" & StartDate & "' And CreateDate <= '" & EndDate & "')"
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " CreateDate >= '" & StartDate & "' And CreateDate <= '" & EndDate & "'"
            End If

            'End checking dates here
        End If

        If IsNothing(AdvancedSearchCriteria.Text) = False And Trim(AdvancedSearchCriteria.Text) <> "" Then
            If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                ' The advanced criteria, already validated above, are inserted verbatim inside
                ' parentheses.
                SearchCriteriaString = SearchCriteriaString & "(" & AdvancedSearchCriteria.Text & ")"
            Else
                SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        If Not IsNothing(PreSavedCriteria) Then
            ' A pre-saved criterion uses the item's Text as the clause. It is checked only with
            ' IsPlainCriteria, not with CheckCriteria.
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                If Not IsPlainCriteria(PreSavedCriteria.SelectedItem.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please specify valid SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
                If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
                    SearchCriteriaString = SearchCriteriaString & "(" & PreSavedCriteria.SelectedItem.Text & ")"
                Else
                    SearchCriteriaString = SearchCriteriaString & " " & LogicalOperatorString & " (" & PreSavedCriteria.SelectedItem.Text & ")"
                End If
            End If
        End If

        ' With no fields set, "1=1" matches every row. A lone "Not " from the Not box with no
        ' fields is also replaced, so it matches everything too.
        If SearchCriteriaString = "" Or SearchCriteriaString = "Not " Then
            SearchCriteriaString = "1=1"
        End If

        ' A user limited to one group always gets an extra And clause for that group, outside the
        ' Not/Or logic. CStr(False) is "False", which marks that no restriction applies.
        If Not IsNothing(Session("SingleGroupMember")) AndAlso CStr(Session("SingleGroupMember")) <> CStr(False) Then
            SearchCriteriaString = SearchCriteriaString & " And AssignedToGroup = '" & Replace(Session("SingleGroupMember"), "'", "''") & "'"
        End If

        ' The finished criteria, sort field and sort order are stored under fixed session keys.
        ' PopulateTable later rewrites the stored order word.
        Session.Remove("gbl_KnownErrorSearchCriteriaString")
        Session.Add("gbl_KnownErrorSearchCriteriaString", SearchCriteriaString)

        Session.Remove("gbl_KnownErrorSortByField")
        Session.Add("gbl_KnownErrorSortByField", SortBy.SelectedItem.Text)

        Session.Remove("gbl_KnownErrorSortByOrder")
        Session.Add("gbl_KnownErrorSortByOrder", SortOrder.SelectedItem.Text)

        ' Paging is reset in both session and the grid, so a new result set always starts at the
        ' first page.
        Session.Remove("KnownErrorSearchDatagridPage")
        Session.Add("KnownErrorSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0

        ' GoneOut runs before PopulateTable rebinds the grid.
        GoneOut()
        PopulateTable()
        Exit Sub
TheEnd:
        ' Double quotes are doubled and CR/LF are replaced with spaces, so the error description
        ' fits inside a one-line VBScript string literal.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Checks read permission, maps the stored sort order to SQL keywords, then calls BindData.
    ''' Calling it again is harmless because "Asc" and "Desc" match neither test.
    ''' </summary>
    Public Sub PopulateTable()
        If Session("Tracing") = "False" Then On Error GoTo TheEnd

        ' Permission is checked as Read on the "Incident" module, using the login ID with single
        ' quotes doubled. On failure BindData is skipped and the grid keeps its previous state.
        If CheckPermissions(Replace(CType(Session("LoginID"), String), "'", "''"), "Read", "Incident") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to read Known Error Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' "Ascending" and "Descending", as stored from the SortOrder text, become "Asc" and
        ' "Desc". Any other value is left unchanged.
        If Session("gbl_KnownErrorSortByOrder") = "Ascending" Then
            Session.Remove("gbl_KnownErrorSortByOrder")
            Session.Add("gbl_KnownErrorSortByOrder", "Asc")
        End If
        If Session("gbl_KnownErrorSortByOrder") = "Descending" Then
            Session.Remove("gbl_KnownErrorSortByOrder")
            Session.Add("gbl_KnownErrorSortByOrder", "Desc")
        End If

        BindData()

' The error label has no handler code, so a trapped error simply ends the method without a
' message.
TheEnd:
    End Sub


    ''' <summary>
    ''' GoneOut runs before Response.Redirect, because the redirect ends the current response.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GoneOut()
        Response.Redirect("KnownError.aspx")
    End Sub

    ''' <summary>
    ''' Resets every search input, the grid and the confirmation buttons to their starting state.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ErrorMessage.Text = ""
        AdvancedSearchCriteria.Text = ""
        ' After each list is moved to index 0, its first item's Text and Value are overwritten
        ' with "", so that entry is blank from then on.
        Priority.SelectedIndex = 0
        Priority.SelectedItem.Text = ""
        Priority.SelectedItem.Value = ""
        Impact.SelectedIndex = 0
        Impact.SelectedItem.Text = ""
        Impact.SelectedItem.Value = ""
        Statusdropdownlist.SelectedIndex = 0
        Statusdropdownlist.SelectedItem.Text = ""
        Statusdropdownlist.SelectedItem.Value = ""
        KnownErrorID.Text = ""
        AssignedTo.SelectedIndex = 0
        AssignedTo.SelectedItem.Text = ""
        AssignedTo.SelectedItem.Value = ""
        CompanyDropDown.SelectedIndex = 0
        CompanyDropDown.SelectedItem.Text = ""
        CompanyDropDown.SelectedItem.Value = ""
        Manager.SelectedIndex = 0
        Manager.SelectedItem.Text = ""
        Manager.SelectedItem.Value = ""

        AssignToGroup.SelectedIndex = 0
        AssignToGroup.SelectedItem.Text = ""
        AssignToGroup.SelectedItem.Value = ""
        SDate.Text = ""
        EDate.Text = ""
        ' Binding Nothing empties the grid. Both the grid and the page label are then hidden until
        ' the next search.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        NotOperator.Checked = False
        ' The delete button's localized caption is restored and the Yes/No confirmation pair is
        ' disabled, leaving no delete pending.
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete Criteria")
        DeletePreSavedCriteria.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        PreSavedCriteria.SelectedIndex = 0
        PreSavedCriteria.SelectedItem.Text = ""
        PreSavedCriteria.SelectedItem.Value = ""

        ' These keys are removed outright, whereas QuickSearch re-adds them as "False". The stored
        ' criteria and sort keys are left in session.
        Session.Remove("OpenKnownErrorRedirect")
        Session.Remove("Priority1Redirect")
        Session.Remove("KnownErrorSearchDatagridPage")
    End Sub


    ''' <summary>
    ''' Asks the COM business object whether the agent holds the given permission on the module.
    ''' LDAP logins replace the agent ID with their login type, so permissions are looked up per
    ''' LDAP type rather than per user. If an error is trapped, the function returns its default,
    ''' False, which denies access.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo TheEnd

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' The COM reference is released as soon as the result has been read.
        obj = Nothing
TheEnd:
    End Function

End Class
