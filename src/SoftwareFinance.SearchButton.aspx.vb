Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web

Partial Public Class SoftwareFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds a filter string from every non-empty field, stores it in session under
    ''' SoftwareFinanceSearchCriteria and rebinds the grid. Free-text and numeric fields match as
    ''' substrings with LIKE '%value%'. Lists and dates match by equality. PONumber "AB" with
    ''' Currency "US" gives "PurchaseOrder LIKE '%AB%' And Currency LIKE '%US%'".
    ''' </summary>
    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click
        'Error handling
        If (Session("Tracing") = "False") Then
            ' With Tracing set to "False", errors jump to Err_Search and are written to the
            ' response. Otherwise they surface.
            On Error GoTo Err_Search
        End If
        'declare variables
        Dim strSearchString As String = ""
        ' Every condition is joined with this connector, so all entered fields must match.
        Dim strSearchLogic As String = " And "
        If Trim(PONumber.Text).Length <> 0 Then
            ' An empty string means no condition has been added yet, so the first one gets no
            ' leading connector.
            If strSearchString = "" Then
                strSearchString = "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            End If
        End If
        ' The date text is used as typed, with only its quotes doubled. It is neither checked with
        ' IsDate nor reformatted, unlike in SaveFinance_Click.
        If Trim(PurchaseDate.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            End If
        End If
        If Trim(ProjectNumber.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(InvoiceNumber.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            End If
        End If
        ' List values come from SelectedItem.Value without a check for a selection.
        If Trim(CostCategory.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostCategory ='" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(Description.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(CostCenterCode.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostCenterCode ='" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(BudgetCode.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "BudgetCode ='" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(AccountingCode.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "AccountingCode ='" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(CostType.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostType ='" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(UnitPrice.Text).Length <> 0 Then
            If strSearchString = "" Then
                ' Numeric columns are also matched with a LIKE pattern, so input "5" becomes the
                ' pattern '%5%' rather than an equality test.
                strSearchString = "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(SalesTax.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(CostAmount.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(Currency.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            Else
                strSearchString = strSearchString & strSearchLogic & "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            End If
        End If
        If Trim(CostCenterName.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostCenterName ='" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        If Trim(CostTerm.SelectedItem.Value).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostTerm ='" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            End If
        End If
        ' Cost Date is compared like Purchase Date, as raw trimmed text with doubled quotes.
        If Trim(CostDate.Text).Length <> 0 Then
            If strSearchString = "" Then
                strSearchString = "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            Else
                strSearchString = strSearchString & strSearchLogic & "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            End If
        End If
        ' An empty form becomes the always-true condition "1=1", so the stored criteria is never
        ' empty and selects every row.
        If strSearchString = "" Then strSearchString = "1=1"

        'Set sessions
        Session.Remove("SoftwareFinanceSearchCriteria")
        ' Remove followed by Add replaces any earlier criteria, so only the latest search is kept
        ' for the session.
        Session.Add("SoftwareFinanceSearchCriteria", strSearchString)
        'Rebind page
        BindData()
        ' Keeps the success path from falling into Err_Search.
        Exit Sub

Err_Search:
        ' The error description is HTML-encoded before it is written straight into the page
        ' output.
        Response.Write(HttpUtility.HtmlEncode("Search failed: " & Err.Description))
    End Sub

End Class
