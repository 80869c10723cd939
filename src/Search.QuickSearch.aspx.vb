Imports System.Web.UI

Partial Public Class Search
    Inherits System.Web.UI.Page

    '********************************    QuickSearch_Click     ********************************
    '*  Purpose: Procedure to Search based upon quick search parameters.  Such as date range, Status,  or incident ID.                   *
    '* Called from:                                                                                  *
    '* Control: Pressing the QuickSearch Button produces this event.                                 *
    '***************************************************************************************************
    '  Mod 8-3-2010   Changed to look for search field with {Me} to substitute using current logged in User.  Had this for AdvancedCriteria.                                           *
    '***************************************************************************************************
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click

        ' When the session "Tracing" value is the string "False", any runtime error jumps to
        ' HandleError at the end, and the click ends with no message and no search. With any other
        ' value, errors reach the caller.
        If Session("Tracing") = "False" Then On Error GoTo HandleError


        Dim svr_DateTime As Date
        Dim strSDate, strEDate As String
        Dim strBuildCriteria As String
        Dim strConjunction As String
        Dim SQLAdvancedCriteria As String
        Dim oBizClass As Object
        Dim blnSQLInjection As Boolean
        Dim strAdvancedCriteriaValue As String
        Dim StrKeyword As String

        'Check Permissions to Read Incident

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") = False Then


            ' Read permission on Incident is checked before any input is read. The message text
            ' comes from an application entry keyed by the session language plus the English
            ' phrase. It is written into ErrorMessage as a client-side VBScript MsgBox block, and
            ' every early exit in this handler reports through that label.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        'Check to make sure that Search has the correct datetype.
        If Not IncidentID.Text = "" And Not IsNumeric(IncidentID.Text) Then
            ' The ID goes into the criteria without quotes, so it must be numeric. An empty box
            ' skips this check and adds no ID condition.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The IncidentID must be Numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Both dates are checked before any session state changes, so a bad date leaves the
        ' previous search as it was. An empty box passes and later gets a default bound.
        If Not SDate.Text = "" And Not IsDate(SDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If Not EDate.Text = "" And Not IsDate(EDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        ' Remove followed by Add replaces each value, so both redirect flags are "False" for this
        ' search.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")





        ' Item 0 of LogicalOperator selects And, and any other selection gives Or. The chosen word
        ' joins every condition after the first.
        If LogicalOperator.Items(0).Selected = True Then
            strConjunction = " And"

        Else
            strConjunction = "Or"

        End If

        ' With Not checked, the prefix opens the criteria and is also added after the conjunction,
        ' so each condition is negated on its own. For ID 5 and priority 2 with And, the result is
        ' "Not IncidentID = 5  And Not  Priority = 2".
        If NotOperator.Checked = True Then
            strBuildCriteria = "Not "
            strConjunction = strConjunction & " Not "
        Else
            strBuildCriteria = ""

        End If

        'IncidentID Search
        If Trim(IncidentID.Text) <> "" Then
            ' IncidentID is the first condition that can be added, so it never needs a conjunction
            ' in front.
            strBuildCriteria = strBuildCriteria & "IncidentID = " & IncidentID.Text
        End If

        'Populate Priority

        If Not IsNothing(Priority.SelectedItem) Then
            If Trim(Priority.SelectedItem.Value) <> "" Then
                ' A value of "" or just "Not " means no condition has been added yet, so this one
                ' is written without a conjunction; otherwise the conjunction goes in front. Every
                ' filter below repeats this test.
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    ' Priority is compared as a number, without quotes.
                    strBuildCriteria = strBuildCriteria & " Priority = " & Priority.SelectedItem.Value
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " Priority = " & Priority.SelectedItem.Value

                End If
            End If
        End If


        'Populate Assigned To  
        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Value) <> "" Then
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    ' Single quotes are doubled so the value stays inside its SQL literal. The
                    ' same is done for every text value below.
                    strBuildCriteria = strBuildCriteria & "AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"

                End If
            End If
        End If


        If Not IsNothing(CompanyDropDown.SelectedItem) Then
            If Trim(CompanyDropDown.SelectedItem.Value) <> "" Then
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    ' The company filter compares CompanyName with the selected item's Value
                    ' rather than its Text.
                    strBuildCriteria = strBuildCriteria & "CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Value, "'", "''") & "'"
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " CompanyName = '" & Replace(CompanyDropDown.SelectedItem.Value, "'", "''") & "'"

                End If
            End If
        End If


        If Not Trim(ContactName.SelectedItem.Value) = "" Then
            If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                ' The contact filter matches the selected Text against first and last name joined
                ' by one space, so "Ann Lee" matches FirstName Ann with LastName Lee.
                strBuildCriteria = strBuildCriteria & " (FirstName + ' ' + LastName = '" & Replace(ContactName.SelectedItem.Text, "'", "''") & "')  "
            Else
                strBuildCriteria = strBuildCriteria & " " & strConjunction & " (FirstName + ' ' + LastName = '" & Replace(ContactName.SelectedItem.Text, "'", "''") & "') "

            End If
        End If


        'Populate Assigned to Group
        If Not Trim(AssignToGroup.SelectedItem.Value) = "" Then
            If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                ' Group and status match the selected Value exactly.
                strBuildCriteria = strBuildCriteria & "AssignedToGroup = '" & Replace(AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            Else
                strBuildCriteria = strBuildCriteria & " " & strConjunction & " AssignedToGroup = '" & Replace(AssignToGroup.SelectedItem.Value, "'", "''") & "'"

            End If
        End If

        If Not Trim(Statusdropdownlist.SelectedItem.Value) = "" Then
            If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                strBuildCriteria = strBuildCriteria & "Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            Else
                strBuildCriteria = strBuildCriteria & " " & strConjunction & " Status = '" & Replace(Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"

            End If
        End If

        '*****   End Client Information   ******
        If Not Trim(LastName.Text) = "" Then
            If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                ' Last name is a prefix match: "Sm" becomes LastName Like 'Sm%' and finds both
                ' Smith and Smythe.
                strBuildCriteria = strBuildCriteria & "LastName Like '" & Replace(LastName.Text, "'", "''") & "%'"
            Else
                strBuildCriteria = strBuildCriteria & " " & strConjunction & " LastName Like '" & Replace(LastName.Text, "'", "''") & "%'"

            End If
        End If

        ' A date range is added when either bound is filled. The empty side gets a wide fixed
        ' default, so the range stays open on that side.
        If SDate.Text <> "" Or EDate.Text <> "" Then

            ' These repeat the earlier date checks against the same text.
            If Not IsNothing(SDate) Then
                If Not IsDate(SDate.Text) And Not SDate.Text = "" Then

                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
            End If
            If Not IsNothing(EDate) Then
                If Not IsDate(EDate.Text) And Not EDate.Text = "" Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"

                    Exit Sub
                End If
            End If

            ' A missing end date defaults to the late fixed bound, and a missing start date to the
            ' early bound below.
            If IsNothing(EDate) Then
                strEDate = "2039-12-31 00:00:01"
            Else
                If EDate.Text = "" Then
                    strEDate = "2039-12-31 00:00:01"
                Else
                    strEDate = EDate.Text
                End If
            End If
            If IsNothing(SDate) Then
                strSDate = "1990-01-01 23:59:59:"
            Else
                If SDate.Text = "" Then
                    strSDate = "1990-01-01 23:59:59"
                Else
                    strSDate = SDate.Text
                End If
            End If


            ' Each bound is parsed into a Date and rebuilt as year-month-day with a fixed time,
            ' dropping any time that was typed, so the range covers whole days. A start of 5 March
            ' 2010 becomes "2010-3-5 00:00:01" and an end on the same day becomes "2010-3-5
            ' 23:59:59". Month and day are not zero-padded.
            svr_DateTime = strSDate
            strSDate = Year(svr_DateTime) & "-" & Month(svr_DateTime) & "-" & Day(svr_DateTime) & " " & "00:00:01"

            svr_DateTime = strEDate
            strEDate = Year(svr_DateTime) & "-" & Month(svr_DateTime) & "-" & Day(svr_DateTime) & " " & "23:59:59"

            ' As the first condition, the range is written inside parentheses.
            If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                strBuildCriteria = strBuildCriteria & "(StartDate >= '" & strSDate & "' And StartDate <= '" & strEDate & "')"
            Else
                strBuildCriteria = strBuildCriteria & " " & strConjunction & " StartDate >= '" & strSDate & "' And StartDate <= '" & strEDate & "'"

            End If

        End If


        ' Product, version, platform and database compare against the selected item's Text, not
        ' its Value. A blank entry adds nothing.
        If Not IsNothing(Product.SelectedItem) Then
            If Trim(Product.SelectedItem.Text) <> "" Then

                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    strBuildCriteria = strBuildCriteria & "Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " Product = '" & Replace(Product.SelectedItem.Text, "'", "''") & "'"
                End If

            End If
        End If

        'Version
        If Not IsNothing(Version.SelectedItem) Then
            If Trim(Version.SelectedItem.Text) <> "" Then
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    strBuildCriteria = strBuildCriteria & "Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " Version = '" & Replace(Version.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If
        'Platform
        If Not IsNothing(Platform.SelectedItem) Then
            If Trim(Platform.SelectedItem.Text) <> "" Then
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    strBuildCriteria = strBuildCriteria & "Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " Platform = '" & Replace(Platform.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If
        'Database
        If Not IsNothing(Database.SelectedItem) Then
            If Trim(Database.SelectedItem.Text) <> "" Then
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    ' The database selection is matched against the DB column.
                    strBuildCriteria = strBuildCriteria & "DB = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
                Else
                    strBuildCriteria = strBuildCriteria & " " & strConjunction & " DB = '" & Replace(Database.SelectedItem.Text, "'", "''") & "'"
                End If
            End If
        End If

        'Check for Attributes


        If Not IsNothing(AttributesList.SelectedItem) Then
            ' An attribute filter keeps incidents listed in the Attribute table under module
            ' Incident with the chosen attribute name. A blank value accepts any value of that
            ' attribute; otherwise the value must match exactly.
            If Trim(AttributesList.SelectedItem.Text) <> "" Then
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                    If Trim(ValuesList.SelectedItem.Text) = "" Then
                        strBuildCriteria = strBuildCriteria & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                    Else
                        strBuildCriteria = strBuildCriteria & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                    End If
                Else
                    If Trim(ValuesList.SelectedItem.Text) = "" Then
                        strBuildCriteria = strBuildCriteria & strConjunction & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                    Else
                        strBuildCriteria = strBuildCriteria & strConjunction & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                    End If

                End If
            End If
        End If


        If Not IsNothing(PreSavedCriteria.SelectedItem) Then
            If Trim(PreSavedCriteria.SelectedItem.Text) <> "" Then
                ' Pre-saved text is raw where-clause SQL, so it goes through IsPlainCriteria
                ' first. When that returns False, the search stops with a message.
                If Not IsPlainCriteria(PreSavedCriteria.Text) Then
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                    Exit Sub
                End If
                If strBuildCriteria = "" Or strBuildCriteria = "Not " Then

                    ' The saved text is appended unchanged as one more condition.
                    strBuildCriteria = strBuildCriteria & " " & PreSavedCriteria.Text
                Else
                    strBuildCriteria = strBuildCriteria & strConjunction & " " & PreSavedCriteria.Text
                End If
                ' Every {Me} in the whole criteria built so far, not only in the saved text, is
                ' replaced by the quote-doubled login ID. For login agent1, "AssignedTo = '{Me}'"
                ' becomes "AssignedTo = 'agent1'".
                strBuildCriteria = Replace(strBuildCriteria, "{Me}", Replace(Session("LoginID"), "'", "''"))
            End If
        End If

        ' The keyword box is searched only when it is non-blank after trimming. The untrimmed text
        ' is what gets checked and matched.
        If Not Trim(AdvancedSearchCriteria.Text) = "" Then
            SQLAdvancedCriteria = ""
            strAdvancedCriteriaValue = AdvancedSearchCriteria.Text

            ' The keyword text is screened by the BizClass.NET COM object. A True result stops the
            ' search with a fixed, untranslated message.
            oBizClass = CreateObject("BizClass.NET")
            blnSQLInjection = oBizClass.SQLInjection(strAdvancedCriteriaValue)

            oBizClass = Nothing

            If blnSQLInjection = True Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Your Keywords contain words that may be considered SQL Injection. Please choose other keywords. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            ' KeywordSearchType items pick the columns searched: item 0 the summary, item 1 the
            ' resolution summary, and item 2 the worklog comments through a subquery. The selected
            ' ones are joined with or, so choosing 0 and 2 with "printer" finds incidents whose
            ' summary or any worklog comment contains printer.
            If KeywordSearchType.Items(0).Selected = True Then
                StrKeyword = " Summary Like '%" & Replace(strAdvancedCriteriaValue, "'", "''") & "%' "


            End If

            If KeywordSearchType.Items(1).Selected = True Then
                ' StrKeyword starts as Nothing, which VB compares equal to "", so the first
                ' selected column is written without a leading or.
                If StrKeyword = "" Then
                    StrKeyword = " ResolutionSummary Like '%" & Replace(strAdvancedCriteriaValue, "'", "''") & "%' "
                Else
                    StrKeyword = StrKeyword & " or ResolutionSummary Like '%" & Replace(strAdvancedCriteriaValue, "'", "''") & "%' "
                End If

            End If


            If KeywordSearchType.Items(2).Selected = True Then
                If StrKeyword = "" Then
                    StrKeyword = " IncidentID in (Select IncidentID from IncidentWorklog where Comments like '%" & Replace(strAdvancedCriteriaValue, "'", "''") & "%') "
                Else
                    StrKeyword = StrKeyword & " or IncidentID in (Select IncidentID from IncidentWorklog where Comments like '%" & Replace(strAdvancedCriteriaValue, "'", "''") & "%') "
                End If

            End If


            ' If the keyword box is filled but no column is selected, the keyword adds nothing.
            If StrKeyword <> "" Then
            If strBuildCriteria = "" Or strBuildCriteria = "Not " Then
                ' The keyword group is put in parentheses so its or terms stay together. It is
                ' joined with and, whatever the LogicalOperator and NotOperator choices are.
                strBuildCriteria = strBuildCriteria & " (" & StrKeyword & ") "
            Else
                strBuildCriteria = strBuildCriteria & " and (" & StrKeyword & ") "

            End If
            End If
        End If

        ' No conditions, or only the Not prefix, become 1=1, which matches every incident.
        If strBuildCriteria = "" Or strBuildCriteria = "Not " Then strBuildCriteria = "1=1"


        ' The criteria string is stored in session, and the stored sort field and order are
        ' dropped so no earlier sort carries over.
        Session.Remove("gbl_IncidentSearchCriteriaString")
        Session.Add("gbl_IncidentSearchCriteriaString", strBuildCriteria)
        Session.Remove("gbl_IncidentSortByField")
        Session.Remove("gbl_IncidentSortByOrder")
        ' Session keys ignore case, so this removal and the add that follows address the same
        ' entry. The saved page and the grid both restart at page 0 for the new result.
        Session.Remove("SearchDatagridPage")
        Session.Add("SearchDataGridPage", 0)
        DataGrid1.CurrentPageIndex = 0

        ' GoneOut runs before PopulateTable, and both run after the criteria and page index are in
        ' session.
        GoneOut()

        PopulateTable()
        ' Exit Sub keeps the normal path from running into the error label.
        Exit Sub
HandleError:
    End Sub


End Class
