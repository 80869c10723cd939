' Keeps the page's in-progress form input alive across requests by copying it into Session and
' back. SaveDirtyData reads each text box and drop-down and stores non-blank values under keys
' prefixed "SoftwareFinance_". RestoreDirtyData reads the same keys and writes them back into the
' controls. ClearDirtyData removes those keys together with SoftwareID and
' HighlightedSoftwareFinanceID. The three methods share nothing but these Session key names, so a
' key spelled differently in one of them stops that field from round-tripping. RestoreDirtyData
' must run after the drop-down lists have their items, because it restores each selection by
' looking up a stored value among the items already in the list.
Imports System.Data.SqlClient
Partial Public Class SoftwareFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Takes a snapshot of the form into Session, handling each field on its own. A field whose
    ''' text is empty or only whitespace is skipped, so any value an earlier call saved for it stays
    ''' in Session and comes back on restore. The stored text is the untrimmed control text: " PO-17
    ''' " passes the trimmed blank test and is kept with its spaces.
    ''' </summary>
    Private Sub SaveDirtyData()
        'Add the dirty primary keys to the session to restore the record bind
        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            Session.Remove("SoftwareID")
            Session.Add("SoftwareID", Session("RecordLockSoftwareID"))
        End If
        'Persist data in Edit mode
        If Not Trim(PONumber.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_PONumber")
            Session.Add("SoftwareFinance_PONumber", Convert.ToString(PONumber.Text))
        End If
        If Not Trim(PurchaseDate.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_PurchaseDate")
            Session.Add("SoftwareFinance_PurchaseDate", Convert.ToString(PurchaseDate.Text))
        End If
        If Not Trim(CostDate.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostDate")
            Session.Add("SoftwareFinance_CostDate", Convert.ToString(CostDate.Text))
        End If
        ' The key is "PRNumber" although the control is ProjectNumber. RestoreDirtyData and
        ' ClearDirtyData use the same key, so renaming it means changing all three methods.
        If Not Trim(ProjectNumber.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_PRNumber")
            Session.Add("SoftwareFinance_PRNumber", Convert.ToString(ProjectNumber.Text))
        End If
        If Not Trim(InvoiceNumber.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_InvoiceNumber")
            Session.Add("SoftwareFinance_InvoiceNumber", Convert.ToString(InvoiceNumber.Text))
        End If
        ' For drop-downs, both the displayed text and the item value are saved. The blank test
        ' looks only at the text, so an item with an empty caption but a non-empty value is not
        ' saved. RestoreDirtyData selects by the _Value key only.
        If Not Trim(CostCategory.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostCategory_Text")
            Session.Add("SoftwareFinance_CostCategory_Text", Convert.ToString(CostCategory.SelectedItem.Text))
            Session.Remove("SoftwareFinance_CostCategory_Value")
            Session.Add("SoftwareFinance_CostCategory_Value", Convert.ToString(CostCategory.SelectedItem.Value))
        End If
        If Not Trim(CostTerm.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostTerm_Text")
            Session.Add("SoftwareFinance_CostTerm_Text", Convert.ToString(CostTerm.SelectedItem.Text))
            Session.Remove("SoftwareFinance_CostTerm_Value")
            Session.Add("SoftwareFinance_CostTerm_Value", Convert.ToString(CostTerm.SelectedItem.Value))
        End If
        If Not Trim(Description.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_Description")
            Session.Add("SoftwareFinance_Description", Convert.ToString(Description.Text))
        End If
        If Not Trim(CostCenterCode.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostCenterCode_Text")
            Session.Add("SoftwareFinance_CostCenterCode_Text", Convert.ToString(CostCenterCode.SelectedItem.Text))
            Session.Remove("SoftwareFinance_CostCenterCode_Value")
            Session.Add("SoftwareFinance_CostCenterCode_Value", Convert.ToString(CostCenterCode.SelectedItem.Value))
        End If
        If Not Trim(BudgetCode.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_BudgetCode_Text")
            Session.Add("SoftwareFinance_BudgetCode_Text", Convert.ToString(BudgetCode.SelectedItem.Text))
            Session.Remove("SoftwareFinance_BudgetCode_Value")
            Session.Add("SoftwareFinance_BudgetCode_Value", Convert.ToString(BudgetCode.SelectedItem.Value))
        End If
        If Not Trim(AccountingCode.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_AccountingCode_Text")
            Session.Add("SoftwareFinance_AccountingCode_Text", Convert.ToString(AccountingCode.SelectedItem.Text))
            Session.Remove("SoftwareFinance_AccountingCode_Value")
            Session.Add("SoftwareFinance_AccountingCode_Value", Convert.ToString(AccountingCode.SelectedItem.Value))
        End If
        If Not Trim(CostType.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostType_Text")
            Session.Add("SoftwareFinance_CostType_Text", Convert.ToString(CostType.SelectedItem.Text))
            Session.Remove("SoftwareFinance_CostType_Value")
            Session.Add("SoftwareFinance_CostType_Value", Convert.ToString(CostType.SelectedItem.Value))
        End If
        ' Amounts are kept as raw strings and nothing here parses or formats them. Whatever the
        ' user typed, for example "1,200.50", is restored exactly as entered.
        If Not Trim(UnitPrice.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_UnitPrice")
            Session.Add("SoftwareFinance_UnitPrice", Convert.ToString(UnitPrice.Text))
        End If
        If Not Trim(SalesTax.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_SalesTax")
            Session.Add("SoftwareFinance_SalesTax", Convert.ToString(SalesTax.Text))
        End If
        If Not Trim(CostAmount.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostAmount")
            Session.Add("SoftwareFinance_CostAmount", Convert.ToString(CostAmount.Text))
        End If
        If Not Trim(Currency.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_Currency")
            Session.Add("SoftwareFinance_Currency", Convert.ToString(Currency.Text))
        End If
        If Not Trim(CostCenterName.SelectedItem.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_CostCenterName_Text")
            Session.Add("SoftwareFinance_CostCenterName_Text", Convert.ToString(CostCenterName.SelectedItem.Text))
            Session.Remove("SoftwareFinance_CostCenterName_Value")
            Session.Add("SoftwareFinance_CostCenterName_Value", Convert.ToString(CostCenterName.SelectedItem.Value))
        End If
        ' The audit fields (last modified, submitter, submit date) are saved the same way as the
        ' editable fields, so they survive the round trip only if they had text.
        If Not Trim(LastModifiedDate.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_LastModifiedDate")
            Session.Add("SoftwareFinance_LastModifiedDate", Convert.ToString(LastModifiedDate.Text))
        End If
        If Not Trim(LastModifiedBy.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_LastModifiedBy")
            Session.Add("SoftwareFinance_LastModifiedBy", Convert.ToString(LastModifiedBy.Text))
        End If
        If Not Trim(SubmitDate.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_SubmitDate")
            Session.Add("SoftwareFinance_SubmitDate", Convert.ToString(SubmitDate.Text))
        End If
        If Not Trim(Submitter.Text).Length = 0 Then
            Session.Remove("SoftwareFinance_Submitter")
            Session.Add("SoftwareFinance_Submitter", Convert.ToString(Submitter.Text))
        End If
    End Sub
    ''' <summary>
    ''' Removes every key SaveDirtyData can write, plus SoftwareID, HighlightedSoftwareFinanceID and
    ''' SoftwareFinance_DBID. After this, RestoreDirtyData finds nothing and leaves the controls
    ''' untouched. RecordLockSoftwareID is not removed here, so a later SaveDirtyData can still copy
    ''' it back into SoftwareID. Removing a key that is absent does nothing, so calling this twice
    ''' is harmless.
    ''' </summary>
    Private Sub ClearDirtyData()
        'Clear the session variable SoftwareID
        Session.Remove("SoftwareID")
        Session.Remove("HighlightedSoftwareFinanceID")
        Session.Remove("SoftwareFinance_PONumber")
        Session.Remove("SoftwareFinance_PurchaseDate")
        Session.Remove("SoftwareFinance_PRNumber")
        Session.Remove("SoftwareFinance_InvoiceNumber")
        Session.Remove("SoftwareFinance_CostCategory_Text")
        Session.Remove("SoftwareFinance_CostCategory_Value")
        Session.Remove("SoftwareFinance_Description")
        Session.Remove("SoftwareFinance_CostCenterCode_Text")
        Session.Remove("SoftwareFinance_CostCenterCode_Value")
        Session.Remove("SoftwareFinance_BudgetCode_Text")
        Session.Remove("SoftwareFinance_BudgetCode_Value")
        Session.Remove("SoftwareFinance_AccountingCode_Text")
        Session.Remove("SoftwareFinance_AccountingCode_Value")
        Session.Remove("SoftwareFinance_CostType_Text")
        Session.Remove("SoftwareFinance_CostType_Value")
        Session.Remove("SoftwareFinance_UnitPrice")
        Session.Remove("SoftwareFinance_SalesTax")
        Session.Remove("SoftwareFinance_CostAmount")
        Session.Remove("SoftwareFinance_Currency")
        Session.Remove("SoftwareFinance_CostDate")
        Session.Remove("SoftwareFinance_CostCenterName_Text")
        Session.Remove("SoftwareFinance_CostCenterName_Value")
        Session.Remove("SoftwareFinance_CostTerm_Text")
        Session.Remove("SoftwareFinance_CostTerm_Value")
        Session.Remove("SoftwareFinance_LastModifiedDate")
        Session.Remove("SoftwareFinance_LastModifiedBy")
        Session.Remove("SoftwareFinance_Submitter")
        Session.Remove("SoftwareFinance_SubmitDate")
        Session.Remove("SoftwareFinance_DBID")
    End Sub
    ''' <summary>
    ''' Writes the stored values back into the controls. A missing key leaves that control as it is,
    ''' so call this after any default binding it is meant to override, not before.
    ''' </summary>
    Private Sub RestoreDirtyData()
        ' IsNothing only tests whether the key exists. A stored empty string would still be
        ' written into the control, but SaveDirtyData never stores blank text.
        If Not IsNothing(Session("SoftwareFinance_PONumber")) Then
            PONumber.Text = CType(Session("SoftwareFinance_PONumber"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_PurchaseDate")) Then
            PurchaseDate.Text = CType(Session("SoftwareFinance_PurchaseDate"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_PRNumber")) Then
            ProjectNumber.Text = CType(Session("SoftwareFinance_PRNumber"), String)
        End If

        If Not IsNothing(Session("SoftwareFinance_InvoiceNumber")) Then
            InvoiceNumber.Text = CType(Session("SoftwareFinance_InvoiceNumber"), String)
        End If
        ' FindByValue returns Nothing when the stored value is no longer among the items.
        ' IndexOf(Nothing) then gives -1, and setting SelectedIndex to -1 clears the selection
        ' without raising an error. For example, with stored value "42" and a list holding only
        ' "10" and "11", no item ends up selected.
        If Not IsNothing(Session("SoftwareFinance_CostCategory_Value")) Then
            CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(CType(Session("SoftwareFinance_CostCategory_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_Description")) Then
            Description.Text = CType(Session("SoftwareFinance_Description"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_CostCenterCode_Value")) Then
            CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(CType(Session("SoftwareFinance_CostCenterCode_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_BudgetCode_Value")) Then
            BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(CType(Session("SoftwareFinance_BudgetCode_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_AccountingCode_Value")) Then
            AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(CType(Session("SoftwareFinance_AccountingCode_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_CostType_Value")) Then
            CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(CType(Session("SoftwareFinance_CostType_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_UnitPrice")) Then
            UnitPrice.Text = CType(Session("SoftwareFinance_UnitPrice"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_SalesTax")) Then
            SalesTax.Text = CType(Session("SoftwareFinance_SalesTax"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_CostAmount")) Then
            CostAmount.Text = CType(Session("SoftwareFinance_CostAmount"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_Currency")) Then
            Currency.Text = CType(Session("SoftwareFinance_Currency"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_CostDate")) Then
            CostDate.Text = CType(Session("SoftwareFinance_CostDate"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_CostCenterName_Value")) Then
            CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(CType(Session("SoftwareFinance_CostCenterName_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_CostTerm_Value")) Then
            CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(CType(Session("SoftwareFinance_CostTerm_Value"), String)))
        End If
        If Not IsNothing(Session("SoftwareFinance_CostAmount")) Then
            CostAmount.Text = CType(Session("SoftwareFinance_CostAmount"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_LastModifiedBy")) Then
            LastModifiedBy.Text = CType(Session("SoftwareFinance_LastModifiedBy"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_LastModifiedDate")) Then
            LastModifiedDate.Text = CType(Session("SoftwareFinance_LastModifiedDate"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_Submitter")) Then
            Submitter.Text = CType(Session("SoftwareFinance_Submitter"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_SubmitDate")) Then
            SubmitDate.Text = CType(Session("SoftwareFinance_SubmitDate"), String)
        End If
        If Not IsNothing(Session("SoftwareFinance_DBID")) Then
            DBID.Text = CType(Session("SoftwareFinance_dbid"), String)
        End If
    End Sub
End Class
