' Keeps the finance form's field values in session state so they outlive a redirect or reload of
' the page. SaveDirtyData copies each nonblank text box, and each drop-down's selected text and
' value, into session keys that start with ChangeFinance_. RestoreDirtyData writes those values
' back into the controls, and ClearDirtyData removes them along with the change and highlight
' keys. DataGrid1_Click records which grid row was picked and then reloads ChangeFinance.aspx.
' Every method jumps to a silent exit on error only when Session("Tracing") is "False"; otherwise
' errors reach the caller.
Imports System
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Drawing

Partial Class ChangeFinance
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region " ClearDirtyData---this method is used for clearing data that has been put into the session variables"

    ''' <summary>
    ''' Removes every session key that SaveDirtyData and DataGrid1_Click write for this form, so the
    ''' next RestoreDirtyData finds nothing and leaves the controls at their defaults. Removing a
    ''' key that is absent does nothing, so calling this twice is harmless.
    ''' </summary>
    Private Sub ClearDirtyData()

        ' With tracing set to "False", any runtime error jumps to ErrorHandler and the method ends
        ' quietly, skipping the removals after the failing one. With any other setting the error
        ' propagates to the caller.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'changeID
        Session.Remove("ChangeID")
        ' This holds the grid row index that DataGrid1_Click stores, not a record key.
        Session.Remove("HighlightedChangeFinanceID")

        'PONumber
        Session.Remove("ChangeFinance_PONumber")

        'PurchaseDate
        Session.Remove("ChangeFinance_PurchaseDate")

        'ProjectNumber
        Session.Remove("ChangeFinance_PRNumber")

        'InvoiceNumber
        Session.Remove("ChangeFinance_InvoiceNumber")

        'CostCategory
        Session.Remove("ChangeFinance_CostCategory_Text")
        ' Drop-downs are saved under a _Text key and a _Value key, so both are removed to avoid
        ' leaving half of a pair behind.
        Session.Remove("ChangeFinance_CostCategory_Value")

        'Description
        Session.Remove("ChangeFinance_Description")

        'CostCenterCode
        Session.Remove("ChangeFinance_CostCenterCode_Text")
        Session.Remove("ChangeFinance_CostCenterCode_Value")

        'BudgetCode
        Session.Remove("ChangeFinance_BudgetCode_Text")
        Session.Remove("ChangeFinance_BudgetCode_Value")

        'AccountingCode
        Session.Remove("ChangeFinance_AccountingCode_Text")
        Session.Remove("ChangeFinance_AccountingCode_Value")

        'CostType
        Session.Remove("ChangeFinance_CostType_Text")
        Session.Remove("ChangeFinance_CostType_Value")

        'UnitPrice
        Session.Remove("ChangeFinance_UnitPrice")

        'SalesTax
        Session.Remove("ChangeFinance_SalesTax")

        'CostAmount
        Session.Remove("ChangeFinance_CostAmount")

        'Currency
        Session.Remove("ChangeFinance_Currency")

        'CostDate
        Session.Remove("ChangeFinance_CostDate")

        'CostCenterName
        Session.Remove("ChangeFinance_CostCenterName_Text")
        Session.Remove("ChangeFinance_CostCenterName_Value")

        'CostTerm
        Session.Remove("ChangeFinance_CostTerm")
        ' Besides the _Text and _Value pair, the bare CostTerm key is removed too.
        Session.Remove("ChangeFinance_CostTerm_Text")
        Session.Remove("ChangeFinance_CostTerm_Value")

        ' LastModifiedDate
        Session.Remove("ChangeFinance_LastModifiedDate")

        'LastModifiedBy
        Session.Remove("ChangeFinance_LastModifiedBy")

        'Submitter
        Session.Remove("ChangeFinance_Submitter")

        'SubmitDate
        Session.Remove("ChangeFinance_SubmitDate")

        'DBID
        Session.Remove("ChangeFinance_DBID")

' The normal path also falls through to this label after the last removal, so Exit Sub ends both
' the normal run and the error run.
ErrorHandler:
        Exit Sub
    End Sub

#End Region

#Region " RestoreDirtyData---this is a method used when a form element, is cleared the values from the previous page "

    ''' <summary>
    ''' Fills the form controls from the session keys that SaveDirtyData wrote. A control is left
    ''' untouched when its key is absent. This means a field that was blank at save time keeps
    ''' whatever value the page gave it.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'PONumber
        If Not IsNothing(Session("ChangeFinance_PONumber")) Then
            ' The stored text goes back exactly as it was typed, including any leading or trailing
            ' spaces. SaveDirtyData only trims when it tests whether a field is blank.
            PONumber.Text = Session("ChangeFinance_PONumber")
        End If

        'PurchaseDate
        If Not IsNothing(Session("ChangeFinance_PurchaseDate")) Then
            PurchaseDate.Text = Session("ChangeFinance_PurchaseDate")
        End If

        'ProjectNumber
        If Not IsNothing(Session("ChangeFinance_PRNumber")) Then
            ProjectNumber.Text = Session("ChangeFinance_PRNumber")
        End If

        'InvoiceNumber
        If Not IsNothing(Session("ChangeFinance_InvoiceNumber")) Then
            InvoiceNumber.Text = Session("ChangeFinance_InvoiceNumber")
        End If

        'CostCategory
        If Not IsNothing(Session("ChangeFinance_CostCategory_Value")) Then
            ' Drop-downs are restored by value, not by text, so the list must already hold its
            ' items. If the saved value is no longer among them, FindByValue returns Nothing,
            ' IndexOf returns -1, and setting SelectedIndex to -1 clears the selection instead of
            ' keeping the old one.
            CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(Session("ChangeFinance_CostCategory_Value")))
        End If

        'Description
        If Not IsNothing(Session("ChangeFinance_Description")) Then
            Description.Text = Session("ChangeFinance_Description")
        End If

        'CostCenterCode
        If Not IsNothing(Session("ChangeFinance_CostCenterCode_Value")) Then
            CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(Session("ChangeFinance_CostCenterCode_Value")))
        End If

        'BudgetCode
        If Not IsNothing(Session("ChangeFinance_BudgetCode_Value")) Then
            BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(Session("ChangeFinance_BudgetCode_Value")))
        End If

        'AccountingCode
        If Not IsNothing(Session("ChangeFinance_AccountingCode_Value")) Then
            AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(Session("ChangeFinance_AccountingCode_Value")))
        End If

        'CostType
        If Not IsNothing(Session("ChangeFinance_CostType_Value")) Then
            CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(Session("ChangeFinance_CostType_Value")))
        End If

        'UnitPrice
        If Not IsNothing(Session("ChangeFinance_UnitPrice")) Then
            UnitPrice.Text = Session("ChangeFinance_UnitPrice")
        End If

        'SalesTax
        If Not IsNothing(Session("ChangeFinance_SalesTax")) Then
            SalesTax.Text = Session("ChangeFinance_SalesTax")
        End If

        'CostAmount
        If Not IsNothing(Session("ChangeFinance_CostAmount")) Then
            CostAmount.Text = Session("ChangeFinance_CostAmount")
        End If

        'Currency
        If Not IsNothing(Session("ChangeFinance_Currency")) Then
            Currency.Text = Session("ChangeFinance_Currency")
        End If

        'CostDate
        If Not IsNothing(Session("ChangeFinance_CostDate")) Then
            CostDate.Text = Session("ChangeFinance_CostDate")
        End If

        'CostCenterName
        If Not IsNothing(Session("ChangeFinance_CostCenterName_Value")) Then
            ' The _Text key saved next to each value is never read here; only the _Value key
            ' decides the selection.
            CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(Session("ChangeFinance_CostCenterName_Value")))
        End If

        'CostTerm
        If Not IsNothing(Session("ChangeFinance_CostTerm_Value")) Then
            CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(Session("ChangeFinance_CostTerm_Value")))
        End If

        'CostAmount
        If Not IsNothing(Session("ChangeFinance_CostAmount")) Then
            CostAmount.Text = Session("ChangeFinance_CostAmount")
        End If

        ' LastModifiedBy
        If Not IsNothing(Session("ChangeFinance_LastModifiedBy")) Then
            LastModifiedBy.Text = Session("ChangeFinance_LastModifiedBy")
        End If

        ' LastModifiedDate
        If Not IsNothing(Session("ChangeFinance_LastModifiedDate")) Then
            LastModifiedDate.Text = Session("ChangeFinance_LastModifiedDate")
        End If

        ' Submitter
        If Not IsNothing(Session("ChangeFinance_Submitter")) Then
            Submitter.Text = Session("ChangeFinance_Submitter")
        End If

        ' SubmitDate
        If Not IsNothing(Session("ChangeFinance_SubmitDate")) Then
            SubmitDate.Text = Session("ChangeFinance_SubmitDate")
        End If

        ' dbid
        If Not IsNothing(Session("ChangeFinance_DBID")) Then
            ' The test and the read spell the key differently, but ASP.NET session keys ignore
            ' case, so both name the same entry.
            DBID.Text = Session("ChangeFinance_dbid")
        End If

' Normal completion and the error jump both end at this label.
ErrorHandler:
        Exit Sub
    End Sub

#End Region

#Region " SaveDirtyData---this method is used to save a piece of data in case the user didnt fill in all the required fields "

    ''' <summary>
    ''' Copies the current form contents into session keys so the entries can be shown again after
    ''' the page reloads. A key is written only when its field holds something other than
    ''' whitespace. A field the user has emptied therefore leaves the previously saved value in
    ''' place until ClearDirtyData runs.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        'ChangeID
        If Not IsNothing(Session("RecordLockChangeID")) Then
            ' The current change id is taken from the record-lock key rather than from a control.
            ' Any earlier ChangeID is replaced only when a lock id is present.
            Session.Remove("ChangeID")
            Session.Add("ChangeID", Session("RecordLockChangeID"))
        End If

        'PONumber
        If Not Trim(PONumber.Text).Length = 0 Then
            ' For example, "  " trims to length 0 and is not saved, while " 42 " is saved with its
            ' spaces intact. The Remove before Add guarantees a single fresh entry under the key.
            Session.Remove("ChangeFinance_PONumber")
            Session.Add("ChangeFinance_PONumber", PONumber.Text)
        End If

        'PurchaseDate
        If Not Trim(PurchaseDate.Text).Length = 0 Then
            Session.Remove("ChangeFinance_PurchaseDate")
            Session.Add("ChangeFinance_PurchaseDate", PurchaseDate.Text)
        End If

        'CostDate
        If Not Trim(CostDate.Text).Length = 0 Then
            Session.Remove("ChangeFinance_CostDate")
            Session.Add("ChangeFinance_CostDate", CostDate.Text)
        End If

        'ProjectNumber
        If Not Trim(ProjectNumber.Text).Length = 0 Then
            Session.Remove("ChangeFinance_PRNumber")
            Session.Add("ChangeFinance_PRNumber", ProjectNumber.Text)
        End If

        'InvoiceNumber
        If Not Trim(InvoiceNumber.Text).Length = 0 Then
            Session.Remove("ChangeFinance_InvoiceNumber")
            Session.Add("ChangeFinance_InvoiceNumber", InvoiceNumber.Text)
        End If

        'CostCategory
        If Not Trim(CostCategory.SelectedItem.Text).Length = 0 Then
            ' If the list has no selected item, SelectedItem is Nothing and reading its Text
            ' raises an error. With tracing "False", that error ends the method and skips every
            ' field saved after this one.
            Session.Remove("ChangeFinance_CostCategory_Text")
            Session.Add("ChangeFinance_CostCategory_Text", CostCategory.SelectedItem.Text)
            Session.Remove("ChangeFinance_CostCategory_Value")
            ' The value is what RestoreDirtyData uses to reselect the item; the text is stored
            ' alongside it.
            Session.Add("ChangeFinance_CostCategory_Value", CostCategory.SelectedItem.Value)
        End If

        ' CostTerm
        If Not Trim(CostTerm.SelectedItem.Text).Length = 0 Then
            Session.Remove("ChangeFinance_CostTerm_Text")
            Session.Add("ChangeFinance_CostTerm_Text", CostTerm.SelectedItem.Text)
            Session.Remove("ChangeFinance_CostTerm_Value")
            Session.Add("ChangeFinance_CostTerm_Value", CostTerm.SelectedItem.Value)
        End If

        'Description
        If Not Trim(Description.Text).Length = 0 Then
            Session.Remove("ChangeFinance_Description")
            Session.Add("ChangeFinance_Description", Description.Text)
        End If

        'CostCenterCode
        If Not Trim(CostCenterCode.SelectedItem.Text).Length = 0 Then
            Session.Remove("ChangeFinance_CostCenterCode_Text")
            Session.Add("ChangeFinance_CostCenterCode_Text", CostCenterCode.SelectedItem.Text)
            Session.Remove("ChangeFinance_CostCenterCode_Value")
            Session.Add("ChangeFinance_CostCenterCode_Value", CostCenterCode.SelectedItem.Value)
        End If

        'BudgetCode
        If Not Trim(BudgetCode.SelectedItem.Text).Length = 0 Then
            Session.Remove("ChangeFinance_BudgetCode_Text")
            Session.Add("ChangeFinance_BudgetCode_Text", BudgetCode.SelectedItem.Text)
            Session.Remove("ChangeFinance_BudgetCode_Value")
            Session.Add("ChangeFinance_BudgetCode_Value", BudgetCode.SelectedItem.Value)
        End If

        'AccountingCode
        If Not Trim(AccountingCode.SelectedItem.Text).Length = 0 Then
            Session.Remove("ChangeFinance_AccountingCode_Text")
            Session.Add("ChangeFinance_AccountingCode_Text", AccountingCode.SelectedItem.Text)
            Session.Remove("ChangeFinance_AccountingCode_Value")
            Session.Add("ChangeFinance_AccountingCode_Value", AccountingCode.SelectedItem.Value)
        End If

        'CostType
        If Not Trim(CostType.SelectedItem.Text).Length = 0 Then
            Session.Remove("ChangeFinance_CostType_Text")
            Session.Add("ChangeFinance_CostType_Text", CostType.SelectedItem.Text)
            Session.Remove("ChangeFinance_CostType_Value")
            Session.Add("ChangeFinance_CostType_Value", CostType.SelectedItem.Value)
        End If

        'UnitPrice
        If Not Trim(UnitPrice.Text).Length = 0 Then
            Session.Remove("ChangeFinance_UnitPrice")
            Session.Add("ChangeFinance_UnitPrice", UnitPrice.Text)
        End If

        'SalesTax
        If Not Trim(SalesTax.Text).Length = 0 Then
            Session.Remove("ChangeFinance_SalesTax")
            Session.Add("ChangeFinance_SalesTax", SalesTax.Text)
        End If

        'CostAmount
        If Not Trim(CostAmount.Text).Length = 0 Then
            Session.Remove("ChangeFinance_CostAmount")
            Session.Add("ChangeFinance_CostAmount", CostAmount.Text)
        End If

        'Currency
        If Not Trim(Currency.Text).Length = 0 Then
            Session.Remove("ChangeFinance_Currency")
            Session.Add("ChangeFinance_Currency", Currency.Text)
        End If

        'CostCenterName
        If Not Trim(CostCenterName.SelectedItem.Text).Length = 0 Then
            Session.Remove("ChangeFinance_CostCenterName_Text")
            Session.Add("ChangeFinance_CostCenterName_Text", CostCenterName.SelectedItem.Text)
            Session.Remove("ChangeFinance_CostCenterName_Value")
            Session.Add("ChangeFinance_CostCenterName_Value", CostCenterName.SelectedItem.Value)
        End If

        ' LastModifiedDate
        If Not Trim(LastModifiedDate.Text).Length = 0 Then
            Session.Remove("ChangeFinance_LastModifiedDate")
            Session.Add("ChangeFinance_LastModifiedDate", LastModifiedDate.Text)
        End If

        'LastModifiedBy
        If Not Trim(LastModifiedBy.Text).Length = 0 Then
            Session.Remove("ChangeFinance_LastModifiedBy")
            Session.Add("ChangeFinance_LastModifiedBy", LastModifiedBy.Text)
        End If

        'SubmitDate
        If Not Trim(SubmitDate.Text).Length = 0 Then
            Session.Remove("ChangeFinance_SubmitDate")
            Session.Add("ChangeFinance_SubmitDate", SubmitDate.Text)
        End If

        'Submitter
        If Not Trim(Submitter.Text).Length = 0 Then
            Session.Remove("ChangeFinance_Submitter")
            Session.Add("ChangeFinance_Submitter", Submitter.Text)
        End If
' Reached by normal fall-through as well as by the error jump, so the method always leaves through
' this Exit Sub.
ErrorHandler:
        Exit Sub
    End Sub

#End Region

#Region " DataGrid1_Click---this method executes when the user selects a record from the datagrid "
    ''' <summary>
    ''' Handles a command raised from a grid row. It records the picked row and its data key in
    ''' session, then reloads the page so the selection can be acted on in the next request.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Other command names raised by the grid fall straight through to the exit.
        If e.CommandName = "FinanceID_Click" Then
            Dim key As String
            ' ItemIndex is the row's position among the rows currently bound, and DataKeys is
            ' indexed the same way. Clicking the third row gives ItemIndex 2, and the key becomes
            ' DataKeys(2) converted to a string.
            key = CType(DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer)), String)
            Session.Remove("HighlightedChangeFinanceID")
            ' The integer row position is stored, not the key, so it only identifies the row while
            ' the grid shows the same rows in the same order.
            Session.Add("HighlightedChangeFinanceID", e.Item.ItemIndex)
            Session.Remove("RecordLockChangeFinanceID")
            Session.Add("RecordLockChangeFinanceID", key)
            ' Redirecting to the same page starts a fresh request, so session state is the only
            ' thing that carries the chosen key and row index across.
            Response.Redirect("ChangeFinance.aspx")
        End If

' The label is reached by fall-through when the command name does not match, and by the error jump
' when tracing is "False".
ErrorHandler:
        Exit Sub
    End Sub

#End Region

End Class
