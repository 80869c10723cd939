Option Strict Off
option Explicit On
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO

Partial Public Class Search
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the same kind of search as a normal query, then sends the bound grid to the browser as
    ''' an Excel download. Each validation failure shows a client-side message box through
    ''' ErrorMessage and exits before session is touched. The where clause is built term by term and
    ''' stored in session for BindData, which adds the visibility limit and fetches the rows.
    ''' </summary>
    Protected Sub ExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToExcel.Click
        ' When errors are trapped they go to AUDITERROR, which also receives the abort raised by
        ' Response.End.
        If (Session("Tracing") = "False") Then
            On Error GoTo AUDITERROR
        End If
        Dim Filename As String
        Dim htmlTextWriter As HtmlTextWriter
        Dim SearchStr As String
        Dim bizObject As Object
        Dim BooleanStr As String
        Dim KeywordSearchCriteria As String
        Dim SearchDescription As String
        'validation-----------
        'check permission----------
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Incident") Then
            ' The message is emitted as a vbscript block inside the label, so it runs in the
            ' browser when the page returns.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to read Incident Information.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        'Check IncidentID ----------------------------------------
        If (Me.IncidentID.Text <> "") And (Not IsNumeric(Me.IncidentID.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The IncidentID must be Numeric.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        'Validate Start and End Dates prior to the query----------------
        If (Me.SDate.Text <> "") And (Not IsDate(Me.SDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        If (Me.EDate.Text <> "") And (Not IsDate(Me.EDate.Text)) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        'Build SQL Expression---------------------------
        Session.Remove("OpenIncidentRedirect")
        ' Both shortcut flags are set to False before the new criteria is stored.
        Session.Add("OpenIncidentRedirect", "False")
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "False")
        'Set up Boolean join
        If (Me.LogicalOperator.Items.Item(0).Selected) Then
            BooleanStr = " And"
        Else
            BooleanStr = "Or"
        End If
        'Set up Not (Boolean)
        If (Me.NotOperator.Checked) Then
            SearchStr = "Not "
            BooleanStr = BooleanStr & " Not "
        Else
            SearchStr = ""
        End If
        'Incident ID
        If (Trim(Me.IncidentID.Text) <> "") Then
            ' The ID is inserted unquoted, and the earlier numeric check makes it a number.
            SearchStr = SearchStr & "IncidentID = " & Me.IncidentID.Text & ""
        End If
        'Priority
        If (Not IsNothing(Me.Priority.SelectedItem)) AndAlso (Trim(Me.Priority.SelectedItem.Value) <> "") Then
            ' A clause still equal to empty or Not means no term has been added yet, so the first
            ' term goes in without a joiner. This test repeats for every field below.
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & " Priority = " & Me.Priority.SelectedItem.Value & ""
            Else
                SearchStr = SearchStr & " " & BooleanStr & " Priority = " & Me.Priority.SelectedItem.Value & ""
            End If
        End If
        'OwnerID
        If (Not IsNothing(Me.AssignedTo.SelectedItem)) AndAlso (Trim(Me.AssignedTo.SelectedItem.Value) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "AssignedTo = '" & Replace(Me.AssignedTo.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " AssignedTo = '" & Replace(Me.AssignedTo.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        'CompanyDrop
        If (Not IsNothing(Me.CompanyDropDown.SelectedItem)) AndAlso (Trim(Me.CompanyDropDown.SelectedItem.Value) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "CompanyName = '" & Replace(Me.CompanyDropDown.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " CompanyName = '" & Replace(Me.CompanyDropDown.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        'ContactID
        If (Trim((ContactName.SelectedItem.Value)) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & " (FirstName + ' ' + LastName = '" & Replace(Me.ContactName.SelectedItem.Text, "'", "''") & "')  "
            Else
                SearchStr = SearchStr & " " & BooleanStr & " (FirstName + ' ' + LastName = '" & Replace(Me.ContactName.SelectedItem.Text, "'", "''") & "') "
            End If
        End If
        'Assigned To Group
        If (Trim(AssignToGroup.SelectedItem.Value) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "AssignedToGroup = '" & Replace(Me.AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " AssignedToGroup = '" & Replace(Me.AssignToGroup.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        'Status
        If (Trim(Statusdropdownlist.SelectedItem.Value) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "Status = '" & Replace(Me.Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " Status = '" & Replace(Me.Statusdropdownlist.SelectedItem.Value, "'", "''") & "'"
            End If
        End If
        'TechSupportLastName
        If (Trim(LastName.Text) <> "") Then
            ' Prefix match, so Smi matches Smith and Smithers.
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "LastName Like '" & Replace(Me.LastName.Text, "'", "''") & "%'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " LastName Like '" & Replace(Me.LastName.Text, "'", "''") & "%'"
            End If
        End If
        'Start Date & End Date
        Dim SD, ED As String
        ' Either date alone is enough. The missing side defaults to a far start or far end, so the
        ' range is open on that side.
        If (Me.SDate.Text <> "") Or (Me.EDate.Text <> "") Then
            If Not IsNothing(SDate) AndAlso (Not IsDate(SDate.Text) And (SDate.Text <> "")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Start Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            ElseIf Not IsNothing(EDate) AndAlso (Not IsDate(EDate.Text) And (EDate.Text <> "")) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The End Date is not a correct Date / Time format. Please use the Calendar to select.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            Else
                'End Date
                If IsNothing(EDate) Then
                    ED = "2039-12-31 00:00:01"
                ElseIf EDate.Text = "" Then
                    ED = "2039-12-31 00:00:01"
                Else
                    ED = EDate.Text
                End If
                'Start Date
                If IsNothing(SDate) Then
                    SD = "1990-01-01 23:59:59:"
                ElseIf SDate.Text = "" Then
                    SD = "1990-01-01 23:59:59"
                Else
                    SD = SDate.Text
                End If
                Dim StartDate As Date
                StartDate = CDate(SD)
                ' Dates are rewritten as year-month-day without zero padding, which widens the
                ' range to whole days: the start at 00:00:01 and the end at 23:59:59 of the chosen
                ' day.
                SD = CStr(Year(StartDate)) + "-" + CStr(Month(StartDate)) + "-" + CStr(Day(StartDate)) + " 00:00:01"
                SD = CStr(SD)
                Dim EndDate As Date
                EndDate = CDate(ED)
                ED = CStr(Year(EndDate)) + "-" + CStr(Month(EndDate)) + "-" + CStr(Day(EndDate)) + " 23:59:59"
                ED = CStr(ED)
                ' As the first term, the range is wrapped in parentheses.
                If (SearchStr = "") Or (SearchStr = "Not ") Then
                    SearchStr = SearchStr & "(StartDate >= '" & SD & "' And StartDate <= '" & ED & "')"
                Else
                    SearchStr = SearchStr & " " & BooleanStr & " StartDate >= '" & SD & "' And StartDate <= '" & ED & "'"
                End If
            End If
        End If
        'Product
        If Not IsNothing(Me.Product.SelectedItem) AndAlso (Trim(Me.Product.SelectedItem.Text) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " Product = '" & Replace(Me.Product.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'Version
        If Not IsNothing(Me.Version.SelectedItem) AndAlso (Trim(Me.Version.SelectedItem.Text) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "Version = '" & Replace(Me.Version.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " Version = '" & Replace(Me.Version.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'Platform
        If Not IsNothing(Me.Platform.SelectedItem) AndAlso (Trim(Me.Platform.SelectedItem.Text) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "Platform = '" & Replace(Me.Platform.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " Platform = '" & Replace(Me.Platform.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'DB
        If Not IsNothing(Me.Database.SelectedItem) AndAlso (Trim(Me.Database.SelectedItem.Text) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & "DB = '" & Replace(Me.Database.SelectedItem.Text, "'", "''") & "'"
            Else
                SearchStr = SearchStr & " " & BooleanStr & " DB = '" & Replace(Me.Database.SelectedItem.Text, "'", "''") & "'"
            End If
        End If
        'Attribute List (Look up)
        If Not IsNothing(AttributesList.SelectedItem) AndAlso (Trim(AttributesList.SelectedItem.Text) <> "") Then
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                If (Trim(ValuesList.SelectedItem.Text) = "") Then
                    SearchStr = SearchStr & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(Me.AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                Else
                    SearchStr = SearchStr & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(Me.AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(Me.ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
                End If
            ElseIf (Trim(ValuesList.SelectedItem.Text) = "") Then
                SearchStr = SearchStr & BooleanStr & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(Me.AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
            Else
                SearchStr = SearchStr & BooleanStr & " IncidentID in (Select EAModuleID as IncidentID from Attribute where Attribute = '" & Replace(Me.AttributesList.SelectedItem.Text, "'", "''") & "' and AttributeValue = '" & Replace(Me.ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Incident')"
            End If
        End If
        'Preserved Criteria
        If (Not IsNothing(Me.PreSavedCriteria.SelectedItem)) AndAlso (Trim(Me.PreSavedCriteria.SelectedItem.Text) <> "") Then
            ' Saved criteria are raw where-clause text, so they are added only when
            ' IsPlainCriteria accepts them.
            If Not IsPlainCriteria(PreSavedCriteria.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please use standard SQL Where clause syntax.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
            If (SearchStr = "") Or (SearchStr = "Not ") Then
                SearchStr = SearchStr & " " & PreSavedCriteria.Text
            Else
                SearchStr = SearchStr & BooleanStr & " " & PreSavedCriteria.Text
            End If
            'Handle Me condition------------------------------------
            SearchStr = Replace(SearchStr, "{Me}", Replace(Session("LoginID"), "'", "''"))
        End If
        'KeywordsSearch---------------------------------------
        If (Trim(AdvancedSearchCriteria.Text) <> "") Then
            KeywordSearchCriteria = ""
            KeywordSearchCriteria = AdvancedSearchCriteria.Text
            'check the keywords for SQL injection
            bizObject = CreateObject("BizClass.NET")
            ' Keywords flagged by SQLInjection stop the export with a message.
            If bizObject.SQLInjection(KeywordSearchCriteria) Then
                bizObject = Nothing
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""Your Keywords contain words that may be considered SQL Injection. Please choose other keywords. "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            bizObject = Nothing

            ' KeywordSearchType items 0, 1 and 2 pick summary, resolution summary and worklog
            ' comments. The chosen ones are joined with or, and each is a contains match.
            If (Me.KeywordSearchType.Items.Item(0).Selected) Then
                SearchDescription = " Summary Like '%" & Replace(KeywordSearchCriteria, "'", "''") & "%' "
            End If

            If (Me.KeywordSearchType.Items.Item(1).Selected) Then
                If (SearchDescription = "") Then
                    SearchDescription = " ResolutionSummary Like '%" & Replace(KeywordSearchCriteria, "'", "''") & "%' "
                Else
                    SearchDescription = SearchDescription & " or ResolutionSummary Like '%" & Replace(KeywordSearchCriteria, "'", "''") & "%' "
                End If
            End If

            If (Me.KeywordSearchType.Items.Item(2).Selected) Then
                If (SearchDescription = "") Then
                    SearchDescription = " IncidentID in (Select IncidentID from IncidentWorklog where Comments like '%" & Replace(KeywordSearchCriteria, "'", "''") & "%') "
                Else
                    SearchDescription = SearchDescription & " or IncidentID in (Select IncidentID from IncidentWorklog where Comments like '%" & Replace(KeywordSearchCriteria, "'", "''") & "%') "
                End If
            End If

            ' If no keyword type is selected, the keywords add nothing.
            If (SearchDescription <> "") Then
                If (SearchStr = "") Or (SearchStr = "Not ") Then
                    SearchStr = SearchStr & " (" & SearchDescription & ") "
                Else
                    ' The keyword group is always joined with and, whatever LogicalOperator or Not
                    ' say.
                    SearchStr = SearchStr & " and (" & SearchDescription & ") "
                End If
            End If

        End If

        ' Default Search
        If (SearchStr = "") Or (SearchStr = "Not ") Then
            ' With no terms the clause matches every row, still subject to the visibility filter
            ' in BindData.
            SearchStr = "1=1"
        End If
        'Store the search criteria
        Session.Remove("gbl_IncidentSearchCriteriaString")
        ' The new criteria replaces any earlier search, the stored sort field and order are
        ' dropped, and paging restarts at 0.
        Session.Add("gbl_IncidentSearchCriteriaString", SearchStr)
        Session.Remove("gbl_IncidentSortByField")
        Session.Remove("gbl_IncidentSortByOrder")
        Session.Remove("SearchDatagridPage")
        Session.Add("SearchDataGridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        ' The ExportToExcel flag exists in session only while BindData runs.
        Session.Add("ExportToExcel", True)
        BindData()
        Session.Remove("ExportToExcel")
        ' Items holds the rows of the first page only, since the page index was just reset.
        If (DataGrid1.Items.Count = 0) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""There are no Search results to export. Please click on 'Search' to get results to export."", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If
        ' The file name carries the day, the short month name and the year, so exports on
        ' different days get different names.
        Filename = "StarsExport-" & CStr((DatePart(DateInterval.Day, Now))) & "-" & System.DateTime.Now.ToString("MMM") & "-" & CStr((DatePart(DateInterval.Year, Now))) & ".xls"
        ' The content type and attachment header make the browser save the output as an Excel
        ' file.
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("content-disposition", "attachment;filename=" & Filename)
        Response.Charset = ""
        Me.EnableViewState = False
        Dim oStringWriter As New System.IO.StringWriter()
        htmlTextWriter = New System.Web.UI.HtmlTextWriter(oStringWriter)
        ' Links and buttons in the grid, such as the ID column's buttons, become plain text before
        ' rendering.
        ClearControls(Me.DataGrid1)
        ' Only the grid is rendered into the string. VerifyRenderingInServerForm is overridden so
        ' this render works outside the form.
        DataGrid1.RenderControl(htmlTextWriter)
        Response.Write(oStringWriter.ToString())
        ' Flush sends the grid, and SuppressContent keeps the page's own markup from following it
        ' into the file. Response.End then raises a ThreadAbortException.
        Response.Flush() : Response.SuppressContent = True
        Response.End()
AUDITERROR:
        ' The abort from Response.End is not a failure, so only other errors show the export
        ' message.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is Threading.ThreadAbortException Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  ""The export could not be completed. Please check your search criteria and try again."", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
        End If
    End Sub

    ' Export helpers: the grid renders outside the form, its links and buttons as plain text.
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub

    ''' <summary>
    ''' Walks children from last to first and recurses before handling the control itself, so
    ''' replacing a child does not shift the index of siblings still to visit. Table cells and
    ''' controls without a parent are left alone. A LinkButton, HyperLink or Button is swapped for a
    ''' literal holding its text.
    ''' </summary>
    Private Sub ClearControls(ByVal control As Control)
        For i As Integer = control.Controls.Count - 1 To 0 Step -1
            ClearControls(control.Controls(i))
        Next
        If Not TypeOf control Is TableCell AndAlso control.Parent IsNot Nothing Then
            Dim text As String = Nothing
            If TypeOf control Is LinkButton Then text = CType(control, LinkButton).Text
            If TypeOf control Is HyperLink Then text = CType(control, HyperLink).Text
            If TypeOf control Is Button Then text = CType(control, Button).Text
            If text IsNot Nothing Then
                ' The literal is inserted at the control's index before the control is removed, so
                ' it takes the same place among its siblings.
                control.Parent.Controls.AddAt(control.Parent.Controls.IndexOf(control), New LiteralControl(text))
                control.Parent.Controls.Remove(control)
            End If
        End If
    End Sub

End Class
