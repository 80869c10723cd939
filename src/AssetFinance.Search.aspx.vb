Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data
Imports System.Web.mail


Partial Class AssetFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds a filter from the search fields the user filled in, stores it under the
    ''' "AssetFinanceSearchCriteria" session key, then calls BindData. Each non-empty field adds one
    ''' condition, and conditions are joined with " And ", so a row must match all of them.
    ''' Free-text fields use LIKE with wildcards on both sides. Drop-down selections and the two
    ''' dates must match exactly. Single quotes are doubled in every value so it stays inside its
    ''' SQL literal.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Search.Click

        ' Starts empty. Each field checks for "" to decide whether it is the first condition and
        ' so needs no leading " And ".
        Dim strCriteria As String

        ' Errors jump to ErrorOccured only when tracing is "False". In that case the stored
        ' criteria are not replaced and BindData is not called.
        If Session.Item("Tracing") = "False" Then
            On Error GoTo ErrorOccured
        End If

        strCriteria = ""

        Dim strAnd As String = " And "

        ' For example, PO "A1" and Invoice "7" give "PurchaseOrder LIKE '%A1%' And InvoiceNumber
        ' LIKE '%7%'".
        If Trim(PONumber.Text).Length <> 0 Then
            If strCriteria = "" Then
                ' The % on both sides makes this a substring match, so "A1" also matches "XA12".
                strCriteria = "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            End If
        End If

        ' The date text is used exactly as typed. It is not checked with IsDate or reformatted,
        ' and it must equal the stored value.
        If Trim(PurchaseDate.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            End If
        End If

        If Trim(ProjectNumber.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(InvoiceNumber.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            End If
        End If

        ' A drop-down counts as a filter only when the selected item has a non-empty value, so a
        ' blank first entry leaves the field out.
        If Trim(CostCategory.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "CostCategory ='" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(Description.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(CostCenterCode.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "CostCenterCode ='" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(BudgetCode.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "BudgetCode ='" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(AccountingCode.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "AccountingCode ='" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(CostType.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "CostType ='" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' The price is placed inside a quoted LIKE pattern as typed, not converted to a number.
        ' Sales Tax and Cost Amount below work the same way.
        If Trim(UnitPrice.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(SalesTax.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(CostAmount.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            End If
        End If

        ' Currency is a text box, so it uses a substring match like the other text fields.
        If Trim(Currency.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            Else
                strCriteria = strCriteria & strAnd & "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            End If
        End If

        If Trim(CostCenterName.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "CostCenterName ='" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        If Trim(CostTerm.SelectedItem.Value).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "CostTerm ='" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            End If
        End If

        ' Cost Date is added last, so when present it always ends the criteria string.
        If Trim(CostDate.Text).Length <> 0 Then
            If strCriteria = "" Then
                strCriteria = "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            Else
                strCriteria = strCriteria & strAnd & "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            End If
        End If

        ' With no field filled, "1=1" is stored, so the criteria are never empty and match every
        ' row.
        If strCriteria = "" Then
            strCriteria = "1=1"
        End If

        ' The earlier search is removed before the new one is added, leaving one value under the
        ' key.
        Session.Remove("AssetFinanceSearchCriteria")
        Session.Add("AssetFinanceSearchCriteria", strCriteria)

        ' BindData runs only after the new criteria are stored.
        BindData()
        ' Exit Sub keeps a successful search from falling through into the error handler.
        Exit Sub

' Only a generic alert is shown, never the error details. The fixed key registers the script at
' most once per response.
ErrorOccured:
        ClientScript.RegisterStartupScript(Me.GetType(), "AssetFinanceSearchError", "alert('The search could not be completed.');", True)
    End Sub

End Class


'-------------------------------------------------------
' End of AssetFinance.aspx.vb
'-------------------------------------------------------
