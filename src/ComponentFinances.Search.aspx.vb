Imports System.Web
Imports System.Web.UI.WebControls


Partial Public Class ComponentFinances
    Inherits System.Web.UI.Page

    '**************************************************************************************************************************************
    '*  Events Code
    '**************************************************************************************************************************************

    Private Sub Search_Click(sender As Object, e As EventArgs) Handles Search.Click
        '************************************************************************************************************************************
        '*  Purpose:
        '*    Events handler for Search button
        '*    Searching for records.
        '*
        '*  Calls:
        '*    BindData()
        '************************************************************************************************************************************
        '*  Calls to:  BindData()
        '************************************************************************************************************************************

        If Session("Tracing") = "False" Then
            ' Errors jump to OnSearchError only when Session("Tracing") is exactly "False". With
            ' any other value, including no value, the error goes up to the caller so it can be
            ' traced.
            On Error GoTo OnSearchError
        End If

        ' strWhere collects one condition for each non-blank field. It stays empty until the first
        ' condition is added, and each block checks that to decide whether to put the joiner in
        ' front.
        Dim strWhere As String = ""
        ' This joiner goes between conditions, so a record must match every filled field at once.
        Dim strAnd = " And "

        ' Free-text fields become LIKE conditions wrapped in %, so a partial entry matches
        ' anywhere in the column. Single quotes are doubled so they stay inside the literal. For
        ' example, O'Neil gives PurchaseOrder LIKE '%O''Neil%'.
        If Trim(PONumber.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            Else
                ' Later conditions are appended after the joiner. The order of these blocks sets
                ' the order of the conditions in the finished string.
                strWhere = strWhere & strAnd & "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            End If
        End If


        ' Date fields use equality with the trimmed text as typed, and the text is not parsed
        ' here. The server compares it with the column.
        If Trim(PurchaseDate.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            End If
        End If

        ' Project and invoice numbers follow the same partial-match pattern as the purchase order.
        If Trim(ProjectNumber.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            End If
        End If


        If Trim(InvoiceNumber.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            End If
        End If

        ' Drop-down lists add an exact-match condition from the selected value. An item with a
        ' blank value adds nothing, so it acts as "any". For example, choosing Travel after a
        ' PONumber filter gives "PurchaseOrder LIKE '%...%' And CostCategory ='Travel'".
        If Trim(CostCategory.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "CostCategory ='" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(Description.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If

        ' The cost center, budget, accounting and cost type lists each repeat the exact-match
        ' pattern, each on its own column.
        If Trim(CostCenterCode.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "CostCenterCode ='" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(BudgetCode.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "BudgetCode ='" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If Trim(AccountingCode.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "AccountingCode ='" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(CostType.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "CostType ='" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' Amount fields are also matched with LIKE against their text. An entry of 12 therefore
        ' matches any value whose text contains 12, such as 112.5.
        If Trim(UnitPrice.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(SalesTax.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(CostAmount.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            End If
        End If
        ' Currency is a text box, so it is matched partially, unlike the list-based codes.
        If Trim(Currency.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            Else
                strWhere = strWhere & strAnd & "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            End If
        End If
        ' CostCenterName and CostTerm come from drop-down lists and are compared exactly.
        If Trim(CostCenterName.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "CostCenterName ='" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(CostTerm.SelectedItem.Value).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "CostTerm ='" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' Like PurchaseDate, CostDate is an exact comparison with the entered text.
        If Trim(CostDate.Text).Length <> 0 Then
            If strWhere = "" Then
                strWhere = "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            Else
                strWhere = strWhere & strAnd & "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            End If
        End If

        ' When no field is filled, 1=1 is used as an always-true condition. This keeps the stored
        ' filter from being empty, and every record qualifies.
        If strWhere = "" Then
            strWhere = "1=1"
        End If

        ' Removing the key before adding it replaces any earlier search's filter.
        Session.Remove("ComponentFinanceSearchCriteria")
        Session.Add("ComponentFinanceSearchCriteria", strWhere)

        ' BindData is called only after the new filter is in session.
        BindData()
        ' Exit Sub stops a successful search from falling through into the error handler below.
        Exit Sub

        '************************************************************************************************************************************
        '*  Code that should run under error condition
        '************************************************************************************************************************************
OnSearchError:
        ' The error text goes only to the trace log. The user gets a generic browser alert.
        Trace.Warn("Search", Err.Description)
        ' The key "SearchError" lets the page register this script at most once per response.
        ClientScript.RegisterStartupScript(Me.GetType(), "SearchError", "alert('The search could not be completed. Please try again.');", True)
    End Sub

End Class
