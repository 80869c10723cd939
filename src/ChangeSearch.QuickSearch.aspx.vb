Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Partial Class ChangeSearch
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    ''' <summary>
    ''' Builds a SQL-style filter from the quick-search form and then runs the search. Each filled
    ''' field appends one condition in a fixed order: the advanced criteria text, ChangeID, the tier
    ''' and classification lists, status, the date range, contact name, and last an attribute
    ''' subquery. Every condition after the first is joined with " And ". A failed check writes a
    ''' VBScript MsgBox block into ErrorMessage and leaves before the session is touched. On success
    ''' the filter goes into Session("gbl_ChangeSearchCriteriaString"), the grid page is reset to 0
    ''' in both the session and DataGrid1, and only then is BindData called.
    ''' </summary>
    Private Sub QuickSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickSearch.Click
        ' The generic handler at Err_Handler is installed only when tracing is "False". With any
        ' other tracing value, runtime errors propagate instead of being shown as the generic
        ' message.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim ActualDateValue As Date
        Dim CompletionDateValue As Date

        Dim CompletionDate As String
        Dim ActualDate As String


        Dim CheckLogic As Boolean = True
        Dim Lscript As String
        Dim EasyAccessBiz As Object
        Dim CriteriaString As String = ""
        Dim WS_DAS As String

        ' A blank ChangeID means no ID filter. A non-numeric value such as "12a" stops the search
        ' before any criteria are built.
        If Trim(ChangeID.Text) <> "" Then
            If Not IsNumeric(ChangeID.Text) Then
                ' The message is a VBScript MsgBox wrapped in a script tag, rendered through the
                ' ErrorMessage control, with its title taken from Session("MsgBoxTitle").
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & "The ChangeID is not a Numeric. Please enter the Change ID Number. " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            ' Adding " and 1=2" makes the clause passed to CheckCriteria match no rows. Only the
            ' unchanged text is later put into CriteriaString.
            WS_DAS = AdvancedSearchCriteria.Text & " and 1=2"
            EasyAccessBiz = CreateObject("EasyAccess.biz")
            ' AndAlso short-circuits, so the late-bound CheckCriteria call runs only when
            ' IsPlainCriteria returns True. Both must succeed for the search to continue.
            CheckLogic = IsPlainCriteria(AdvancedSearchCriteria.Text) AndAlso EasyAccessBiz.CheckCriteria("Change", WS_DAS, Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not CheckLogic Then
                ' The message text is looked up in Application under the language prefix joined to
                ' the English phrase. For example, Session("Language") = "EN" gives the key "EN
                ' The Advanced Search Criteria is invalid...".
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' The advanced text is wrapped in parentheses so that any Or inside it stays grouped when
        ' later conditions are joined with And.
        If Not IsNothing(AdvancedSearchCriteria.Text) And Trim(AdvancedSearchCriteria.Text) <> "" Then
            If Len(CriteriaString) < 1 Then
                CriteriaString = "(" & AdvancedSearchCriteria.Text & ")"
            Else
                CriteriaString = CriteriaString & " And (" & AdvancedSearchCriteria.Text & ")"
            End If
        End If

        'ChangeID
        If Not IsNothing(ChangeID.Text) And Trim(ChangeID.Text) <> "" Then
            ' ChangeID has already been checked as numeric, so it is inserted without quotes.
            If Len(CriteriaString) < 1 Then
                CriteriaString = "ChangeID = " & ChangeID.Text
            Else
                CriteriaString = CriteriaString & " And (ChangeID = " & ChangeID.Text & ")"
            End If
        End If

        ' The list filters share one pattern: skip the list when nothing is selected or the shown
        ' Text is blank, otherwise add an equality on the item's Value with each single quote
        ' doubled. For example, O'Neil becomes 'O''Neil'.
        If Not IsNothing(Product.SelectedItem) Then
            If Trim(Product.SelectedItem.Text) <> "" Then
                ' The first condition gets a leading space and no And; later ones are prefixed
                ' with " And ". Product "A" followed by Version "B" gives " Tier1 = 'A' And Tier2
                ' = 'B'".
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And Tier1 = '" & Replace(Product.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Version.SelectedItem) Then
            ' Unlike its neighbours, this list tests the Value for blankness rather than the Text.
            If Trim(Version.SelectedItem.Value) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And Tier2 = '" & Replace(Version.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Platform.SelectedItem) Then
            If Trim(Platform.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And Tier3 = '" & Replace(Platform.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Database.SelectedItem) Then
            If Trim(Database.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And Tier4 = '" & Replace(Database.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Priority.SelectedItem) Then
            If Trim(Priority.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    ' Priority is compared unquoted, as a number, unlike the other list values.
                    CriteriaString = CriteriaString & " Priority = " & Priority.SelectedItem.Value
                Else
                    CriteriaString = CriteriaString & " And Priority = " & Priority.SelectedItem.Value
                End If
            End If
        End If

        If Not IsNothing(Risk.SelectedItem) Then
            If Trim(Risk.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " Risk = '" & Replace(Risk.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And Risk = '" & Replace(Risk.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(Impact.SelectedItem) Then
            If Trim(Impact.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And Impact = '" & Replace(Impact.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(SLA.SelectedItem) Then
            If Trim(SLA.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " SLA = '" & Replace(SLA.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And SLA = '" & Replace(SLA.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(AssignedToGroup.SelectedItem) Then
            If Trim(AssignedToGroup.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And AssignedToGroup = '" & Replace(AssignedToGroup.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(AssignedTo.SelectedItem) Then
            If Trim(AssignedTo.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And AssignedTo = '" & Replace(AssignedTo.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        If Not IsNothing(ChangeManager.SelectedItem) Then
            If Trim(ChangeManager.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    CriteriaString = CriteriaString & " ChangeManager = '" & Replace(ChangeManager.SelectedItem.Value, "'", "''") & "'"
                Else
                    CriteriaString = CriteriaString & " And ChangeManager = '" & Replace(ChangeManager.SelectedItem.Value, "'", "''") & "'"
                End If
            End If
        End If

        ' There is no Nothing check here, so this list must have a selected item. Otherwise the
        ' error goes to Err_Handler, or propagates while tracing.
        If Trim(StatusDropDownList.SelectedItem.Value) <> "" Then
            If CriteriaString = "" Or CriteriaString = "Not " Then
                CriteriaString = CriteriaString & "Status = '" & Replace(StatusDropDownList.SelectedItem.Value, "'", "''") & "'"
            Else
                CriteriaString = CriteriaString & " And Status = '" & Replace(StatusDropDownList.SelectedItem.Value, "'", "''") & "'"
            End If
        End If

        ' The dates are checked only after the other conditions are built. An invalid date still
        ' discards them all, because the method exits before saving to the session. Blank dates
        ' pass.
        If Not IsNothing(SDate) Then
            If Not IsDate(SDate.Text) And SDate.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & Application.Item(Session("Language") & " The Start Date is not a proper Date format.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If Not IsNothing(EDate) Then
            If Not IsDate(EDate.Text) And EDate.Text <> "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & Application.Item(Session("Language") & " The Completion Date is not a proper Date format.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If Not IsNothing(SDate) Then
            If Trim(SDate.Text) <> "" Then
                ' SDate.Text is converted to Date using the current culture, then rewritten as
                ' year-month-day without zero padding. Month 3, day 7 of year Y becomes "Y-3-7".
                ActualDateValue = SDate.Text
                ActualDate = Year(ActualDateValue) & "-" & _
                    Month(ActualDateValue) & "-" & _
                    DatePart("d", ActualDateValue)
                If CriteriaString = "" Or CriteriaString = "Not " Then
                    ' The start date filters ActualStartDate, while the end date below filters a
                    ' different column, CompletionDate.
                    CriteriaString = CriteriaString & "ActualStartDate >= '" & ActualDate & "'"
                Else
                    CriteriaString = CriteriaString & " And (ActualStartDate >= '" & ActualDate & "')"
                End If
            End If
        End If

        If Not IsNothing(EDate) Then
            If Trim(EDate.Text) <> "" Then

                CompletionDateValue = EDate.Text
                ' Appending " 23:59:59" lets the <= comparison include completions at any time on
                ' the chosen day, not only those at midnight.
                CompletionDate = Year(CompletionDateValue) & "-" & _
                    Month(CompletionDateValue) & "-" & _
                    DatePart("d", CompletionDateValue) & " 23:59:59"

                If CriteriaString = "" Or CriteriaString = "Not " Then
                    CriteriaString = CriteriaString & "CompletionDate <= '" & CompletionDate & "'"
                Else
                    CriteriaString = CriteriaString & " And (CompletionDate <= '" & CompletionDate & "')"
                End If

            End If
        End If

        ' Blankness is tested on the Value, but the comparison uses the shown Text against
        ' FirstName, a space and LastName joined with +. "Ann Lee" matches FirstName "Ann" and
        ' LastName "Lee".
        If Trim(ContactName.SelectedItem.Value) <> "" Then
            If CriteriaString = "" Or CriteriaString = "Not " Then
                CriteriaString = CriteriaString & " (FirstName + ' ' + LastName = '" & Replace(ContactName.SelectedItem.Text, "'", "''") & "')  "
            Else
                CriteriaString = CriteriaString & " And (FirstName + ' ' + LastName = '" & Replace(ContactName.SelectedItem.Text, "'", "''") & "') "
            End If
        End If

        'Attributes
        If Not IsNothing(AttributesList.SelectedItem) Then
            ' The attribute filter keeps changes whose ChangeID appears as EAModuleID in Attribute
            ' rows for EAModule 'Change'. With no value chosen, any row with that attribute name
            ' matches; with a value, the name and value must both match.
            If Trim(AttributesList.SelectedItem.Text) <> "" Then
                If CriteriaString = "" Then
                    ' ValuesList.SelectedItem is used without a Nothing check, so ValuesList needs
                    ' a selection whenever an attribute is chosen.
                    If Trim(ValuesList.SelectedItem.Text) = "" Then
                        CriteriaString = " ChangeID in (Select EAModuleID as ChangeID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Change')"
                    Else
                        CriteriaString = " ChangeID in (Select EAModuleID as ChangeID from Attribute where Attribute = '" & _
                        Replace(AttributesList.SelectedItem.Text, "'", "''") & _
                        "' and AttributeValue = '" & _
                        Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Change')"
                    End If
                Else
                    If Trim(ValuesList.SelectedItem.Text) = "" Then
                        CriteriaString = CriteriaString & " And ChangeID in (Select EAModuleID as ChangeID from Attribute where Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Change')"
                    Else
                        CriteriaString = CriteriaString & " And ChangeID in (Select EAModuleID as ChangeID from Attribute where Attribute = '" & _
                        Replace(AttributesList.SelectedItem.Text, "'", "''") & _
                        "' and AttributeValue = '" & _
                        Replace(ValuesList.SelectedItem.Text, "'", "''") & "' and EAModule = 'Change')"
                    End If
                End If
            End If
        End If

        ' An all-blank form becomes "1=1", a condition true for every row, so the search returns
        ' everything instead of running with an empty filter.
        If Len(Trim(CriteriaString)) = 0 Then
            CriteriaString = "1=1"
        End If
        ' Remove followed by Add replaces the stored value. Both session values are written before
        ' BindData runs.
        Session.Remove("gbl_ChangeSearchCriteriaString")
        Session.Add("gbl_ChangeSearchCriteriaString", CriteriaString)
        Session.Remove("ChangeSearchDatagridPage")
        Session.Add("ChangeSearchDatagridPage", 0)
        ' Resetting to page 0 keeps a new result set from opening on an old page index that may
        ' exceed its page count.
        DataGrid1.CurrentPageIndex = 0
        BindData()
        Exit Sub
Err_Handler:
        ' Only a generic message is shown; the underlying error detail is not displayed.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & "The search could not be completed. Please check the search values and try again. " & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    ''' <summary>
    ''' Checks Read permission on "Change" for the login, with single quotes doubled, before showing
    ''' data. It then turns "Ascending" into "Asc" and "Descending" into "Desc" in the session
    ''' before BindData. Any other sort value is left as it is.
    ''' </summary>
    Sub PopulateTable()
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Change") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  """ & Application.Item(Session("Language") & " You do not have permission to read Change Information.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("gbl_SortByOrder") = "Ascending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")
        End If

        ' The second test runs after the first may have stored "Asc". That does not equal
        ' "Descending", so a value is never converted twice.
        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If

        BindData()

' The handler is empty, so when tracing is "False" an error just ends the method without a
' message.
Err_Handler:
    End Sub

End Class
