Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Partial Public Class ProjectSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Turns the quick-search form into a SQL WHERE clause and shows the matching projects in
    ''' DataGrid1. Any advanced criteria are checked first by IsPlainCriteria and by a CheckCriteria
    ''' call on a late-bound object from CreateObject. Each date box must then be blank or parse as
    ''' a date. Every filled-in field adds one condition, joined by " And ", and the advanced text
    ''' goes last. The clause is stored under ProjectSearchCriteria with the page reset to 0, and
    ''' BindData is called. A results timestamp is stored only after BindData returns.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click

        ' The error trap is set only when the Tracing session value is the string "False". A
        ' missing value compares as an empty string, so errors then propagate normally.
        If Session("Tracing") = "False" Then
            ' Any runtime error jumps straight to L0 and ends the handler without a message,
            ' skipping whatever session updates had not yet run.
            On Error GoTo L0
        End If

        Dim tobj As Object

        Dim sqlwhere As String

        Dim andOperator As String
        Dim dateText

        'checkwhere is used for the custom where clause check
        Dim checkwhere As String
        Dim bIsValid As Boolean
        sqlwhere = ""
        andOperator = " And "

        If (Not IsNothing(AdvancedSearchCriteria.Text)) And (Trim(AdvancedSearchCriteria.Text) <> "") Then
            ' The appended " and 1=2" can never be true, so if the checker runs the text as a
            ' query it returns no rows.
            checkwhere = AdvancedSearchCriteria.Text + " and 1=2"
            tobj = CreateObject("EasyAccess.biz")
            ' Because of AndAlso, CheckCriteria is called only when IsPlainCriteria returns True.
            ' Both must pass for the text to be accepted.
            bIsValid = IsPlainCriteria(AdvancedSearchCriteria.Text) AndAlso tobj.CheckCriteria("Project", checkwhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
            tobj = Nothing
            If bIsValid = False Then
                ' The rejection is sent as a client-side VBScript MsgBox. Its text is looked up in
                ' the Application collection by the session language plus the English sentence,
                ' and its title comes from the session.
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Advanced Search Criteria is invalid. Please specify SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' Each date box must be blank or pass IsDate. The first failing box shows its message and
        ' exits before any criteria are built, so the later CType date conversions only see text
        ' that passed IsDate.
        If Not ((ProposedStart.Text = "") Or IsDate(ProposedStart.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Proposed Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not ((ActualStart.Text = "") Or IsDate(ActualStart.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Actual Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not ((ProposedEnd.Text = "") Or IsDate(ProposedEnd.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Proposed End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not ((ActualEnd.Text = "") Or IsDate(ActualEnd.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Actual End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not ((Deadline.Text = "") Or IsDate(Deadline.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Deadline Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If Not ((AuditDate.Text = "") Or IsDate(AuditDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " The Audit Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Len returns the trimmed length, and any nonzero length counts as True. Every block then
        ' follows the same pattern: the first condition starts sqlwhere, and later ones are
        ' prefixed with " And ".
        If Len((Trim(ProjectName.Text))) Then
            If sqlwhere = "" Then
                ' Single quotes are doubled so the value stays inside the literal. For example,
                ' "Main St's" becomes '%Main St''s%', and the % wildcards give a contains match.
                sqlwhere = "ProjectName LIKE '%" + Replace(Trim(ProjectName.Text), "'", "''") + "%'"
            Else
                sqlwhere = sqlwhere + andOperator + "ProjectName LIKE '%" + Replace(Trim(ProjectName.Text), "'", "''") + "%'"
            End If
        End If
        ' Status uses the item's Text both as the test and as the compared value, so a blank-text
        ' item adds no condition.
        If Len((Trim(Status.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Status = '" + Replace(Trim(Status.SelectedItem.Text), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "Status = '" + Replace(Trim(Status.SelectedItem.Text), "'", "''") + "'"
            End If
        End If
        If Len((Trim(Location.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Location LIKE '%" + Replace(Trim(Location.Text), "'", "''") + "%'"
            Else
                sqlwhere = sqlwhere + andOperator + "Location LIKE '%" + Replace(Trim(Location.Text), "'", "''") + "%'"
            End If
        End If
        If Len((Trim(Impact.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Impact = '" + Replace(Trim(Impact.SelectedItem.Text), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "Impact = '" + Replace(Trim(Impact.SelectedItem.Text), "'", "''") + "'"
            End If
        End If

        ' Here the Text decides whether a condition is added, but the item's Value is what gets
        ' compared. An item with blank Text is ignored even if its Value is set.
        If Len((Trim(Priority.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Priority = '" + Replace(Trim(Priority.SelectedItem.Value), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "Priority = '" + Replace(Trim(Priority.SelectedItem.Value), "'", "''") + "'"
            End If
        End If

        If Len((Trim(Priority.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Priority = '" + Replace(Trim(Priority.SelectedItem.Value), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "Priority = '" + Replace(Trim(Priority.SelectedItem.Value), "'", "''") + "'"
            End If
        End If

        ' Owner and Manager follow the same Text-test, Value-compare rule as Priority.
        If Len((Trim(Owner.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Owner = '" + Replace(Trim(Owner.SelectedItem.Value), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "Owner = '" + Replace(Trim(Owner.SelectedItem.Value), "'", "''") + "'"
            End If
        End If

        If Len((Trim(Manager.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "Manager = '" + Replace(Trim(Manager.SelectedItem.Value), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "Manager = '" + Replace(Trim(Manager.SelectedItem.Value), "'", "''") + "'"
            End If
        End If

        ' The Commitee list filters the SteeringCommittee column by the item's Text.
        If Len((Trim(Commitee.SelectedItem.Text))) Then
            If sqlwhere = "" Then
                sqlwhere = "SteeringCommittee = '" + Replace(Trim(Commitee.SelectedItem.Text), "'", "''") + "'"
            Else
                sqlwhere = sqlwhere + andOperator + "SteeringCommittee = '" + Replace(Trim(Commitee.SelectedItem.Text), "'", "''") + "'"
            End If
        End If

        If Len((Trim(ProposedStart.Text))) Then
            dateText = ""

            ' The date is rebuilt as year-month-day without zero padding. For example, the 7th of
            ' March gives "<year>-3-7". The text is parsed with the same culture rules IsDate
            ' used.
            dateText = CType(Year(CType(ProposedStart.Text, Date)), String) + "-" + _
                      CType(Month(CType(ProposedStart.Text, Date)), String) + "-" + _
                      CType(Day(CType(ProposedStart.Text, Date)), String)

            ' The start and end fields use plain equality with the date-only literal.
            If sqlwhere = "" Then
                sqlwhere = "ProposedStart = '" + Trim(dateText) + "'"

            Else
                sqlwhere = sqlwhere + andOperator + "ProposedStart = '" + Trim(dateText) + "'"
            End If
        End If

        If Len((Trim(ActualStart.Text))) Then
            dateText = ""

            dateText = CType(Year(CType(ActualStart.Text, Date)), String) + "-" + _
                                 CType(Month(CType(ActualStart.Text, Date)), String) + "-" + _
                                 CType(Day(CType(ActualStart.Text, Date)), String)
            If sqlwhere = "" Then
                sqlwhere = "ActualStart = '" + Trim(dateText) + "'"

            Else
                sqlwhere = sqlwhere + andOperator + "ActualStart = '" + Trim(dateText) + "'"
            End If
        End If

        If Len((Trim(ProposedEnd.Text))) Then
            dateText = ""
            dateText = CType(Year(CType(ProposedEnd.Text, Date)), String) + "-" + _
                      CType(Month(CType(ProposedEnd.Text, Date)), String) + "-" + _
                      CType(Day(CType(ProposedEnd.Text, Date)), String)
            If sqlwhere = "" Then
                sqlwhere = "ProposedEnd = '" + Trim(dateText) + "'"

            Else
                sqlwhere = sqlwhere + andOperator + "ProposedEnd = '" + Trim(dateText) + "'"
            End If
        End If

        If Len((Trim(ActualEnd.Text))) Then
            dateText = ""
            dateText = CType(Year(CType(ActualEnd.Text, Date)), String) + "-" + _
                            CType(Month(CType(ActualEnd.Text, Date)), String) + "-" + _
                            CType(Day(CType(ActualEnd.Text, Date)), String)
            If sqlwhere = "" Then
                sqlwhere = "ActualEnd = '" + Trim(dateText) + "'"

            Else
                sqlwhere = sqlwhere + andOperator + "ActualEnd = '" + Trim(dateText) + "'"

            End If
        End If

        If Len((Trim(Deadline.Text))) Then
            dateText = ""

            dateText = CType(Year(CType(Deadline.Text, Date)), String) + "-" + _
                      CType(Month(CType(Deadline.Text, Date)), String) + "-" + _
                      CType(Day(CType(Deadline.Text, Date)), String)
            If sqlwhere = "" Then
                ' Deadline uses a range from the start of the day through 23:59:59, so a value at
                ' any time of that day matches.
                sqlwhere = "Deadline >= '" + Trim(dateText) + "' And Deadline <= '" + Trim(dateText) + " 23:59:59'"

            Else
                sqlwhere = sqlwhere + andOperator + "Deadline >= '" + Trim(dateText) + "' And Deadline <= '" + Trim(dateText) + " 23:59:59'"
            End If
        End If

        If Len((Trim(AuditDate.Text))) Then
            dateText = ""

            dateText = CType(Year(CType(AuditDate.Text, Date)), String) + "-" + _
                      CType(Month(CType(AuditDate.Text, Date)), String) + "-" + _
                      CType(Day(CType(AuditDate.Text, Date)), String)
            If sqlwhere = "" Then
                ' AuditDate gets the same whole-day range as Deadline.
                sqlwhere = "AuditDate >= '" + Trim(dateText) + "' And AuditDate <= '" + Trim(dateText) + " 23:59:59'"

            Else
                sqlwhere = sqlwhere + andOperator + "AuditDate >= '" + Trim(dateText) + "' And AuditDate <= '" + Trim(dateText) + " 23:59:59'"
            End If
        End If

        ' The advanced text was validated above and is appended last. It is used as written, with
        ' only Trim applied.
        If Len((Trim(AdvancedSearchCriteria.Text))) Then
            If sqlwhere = "" Then
                ' When it is the only condition it is used bare. Combined with others, it is
                ' wrapped in parentheses so that an OR inside it cannot bind across the And chain.
                ' For example, "A or B" after a status filter becomes "Status = 'x' And (A or B)".
                sqlwhere = Trim(AdvancedSearchCriteria.Text)

            Else
                sqlwhere = sqlwhere + andOperator + "(" + Trim(AdvancedSearchCriteria.Text) + ")"
            End If
        End If

        If sqlwhere = "" Then
            ' "1=1" stands for match-all, so the stored criteria are never empty when nothing was
            ' entered.
            sqlwhere = "1=1"
        End If

        ' Remove followed by Add replaces any earlier criteria in the session.
        Session.Remove("ProjectSearchCriteria")
        Session.Add("ProjectSearchCriteria", sqlwhere)

        Session.Remove("ProjectSearchDatagridPage")
        ' The page is reset to 0 in both the session and the grid, because the new filter can
        ' yield fewer pages than the page last shown.
        Session.Add("ProjectSearchDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        Call BindData()

        ' The timestamp is written only after BindData returns. If an error trips the trap, the
        ' old timestamp stays.
        Session.Remove("ProjectSearchResultsTimestamp")
        Session.Add("ProjectSearchResultsTimestamp", Now())

' This is the target of the error trap. Reaching it by a normal run or by an error simply ends the
' handler.
L0:
    End Sub

End Class
