' Builds a filter expression from the search form on the ChangeFinance page, stores it in session,
' and then calls BindData. Each text box or dropdown that holds a non-blank value adds one
' condition, and the conditions are joined with " And ". Text fields become substring LIKE
' patterns, while dates and dropdown values must match exactly. The expression is written to the
' "ChangeFinanceSearchCriteria" session key before BindData is called.
Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page

    '1.  Click Search. To search for specific records, enter your criteria in the fields then click search
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click

        ' The error trap is set only when the Tracing session value is "False"; any error then
        ' jumps to ErrorHandler and the sub ends quietly. For any other value, errors surface
        ' normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Starts empty. Each block below checks for empty to decide whether to write the first
        ' condition bare or to prefix " And ".
        Dim Criteria As String = ""
        Dim Andstring As String = " And "


        ' Length is used as a Boolean, so any non-zero length counts as true. Input that is blank
        ' or only spaces adds no condition.
        If Trim(PONumber.Text).Length Then
            If Criteria = "" Then
                ' Single quotes are doubled so an apostrophe stays inside the quoted literal:
                ' O'Brien becomes O''Brien. The surrounding % signs make this a contains-match, so
                ' "  12 " gives PurchaseOrder LIKE '%12%'.
                Criteria = "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            Else
                ' With an earlier condition in place, PONumber "12" then CostType "Fixed" end up
                ' as "PurchaseOrder LIKE '%12%' And CostType ='Fixed'".
                Criteria = Criteria & Andstring & "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(PurchaseDate.Text).Length Then
            If Criteria = "" Then
                ' Dates are compared for equality as quoted text, not as a range. The record
                ' matches only if the entered text equals its stored date.
                Criteria = "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            End If
        End If
        If Trim(ProjectNumber.Text).Length Then
            If Criteria = "" Then
                Criteria = "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(InvoiceNumber.Text).Length Then
            If Criteria = "" Then
                Criteria = "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            End If
        End If
        ' The dropdown filters read SelectedItem.Value and require an exact match. An item whose
        ' value is empty or blank adds no filter, so it acts as "any".
        If Trim(CostCategory.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "CostCategory ='" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(Description.Text).Length Then
            If Criteria = "" Then
                Criteria = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(CostCenterCode.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "CostCenterCode ='" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(BudgetCode.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "BudgetCode ='" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(AccountingCode.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "AccountingCode ='" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(CostType.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "CostType ='" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' Numeric fields are matched as substring patterns, not compared as numbers. An entry of
        ' "5" can match any value whose text contains a 5.
        If Trim(UnitPrice.Text).Length Then
            If Criteria = "" Then
                Criteria = "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(SalesTax.Text).Length Then
            If Criteria = "" Then
                Criteria = "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(CostAmount.Text).Length Then
            If Criteria = "" Then
                Criteria = "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(Currency.Text).Length Then
            If Criteria = "" Then
                Criteria = "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            Else
                Criteria = Criteria & Andstring & "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            End If
        End If
        ' CostCenterName is filtered separately from CostCenterCode. When both are chosen, a
        ' record must satisfy both conditions.
        If Trim(CostCenterName.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "CostCenterName ='" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(CostTerm.SelectedItem.Value).Length Then
            If Criteria = "" Then
                Criteria = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "CostTerm ='" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' CostDate uses the same exact text equality as PurchaseDate.
        If Trim(CostDate.Text).Length Then
            If Criteria = "" Then
                Criteria = "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            Else
                Criteria = Criteria & Andstring & "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            End If
        End If
        ' With no fields filled in, the condition "1=1" is used, which is true for every row. The
        ' stored criteria is therefore never an empty string.
        If Criteria = "" Then
            Criteria = "1=1"
        End If
        ' The previous search's criteria is replaced under the same key, so only the latest search
        ' is kept in the session.
        Session.Remove("ChangeFinanceSearchCriteria")
        Session.Add("ChangeFinanceSearchCriteria", Criteria)

        ' The criteria is stored first and BindData is called last, after the session key holds
        ' this search.
        BindData()

' Normal flow falls through this label as well. Either way the sub ends with no further action.
ErrorHandler:
    End Sub

End Class
