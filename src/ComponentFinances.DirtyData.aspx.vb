' Keeps what the user has typed or picked on the ComponentFinances page alive while they visit
' other pages, by copying it into the ASP.NET session and back. SaveDirtyData writes each
' non-blank text box, and the text and value of each selected dropdown item, under a
' ComponentFinance_ key. RestoreDirtyData puts those values back into the controls, and
' ClearDirtyData removes the whole set along with the selected component and the highlighted row.
' The grid handlers store the page index, the highlighted row and the clicked row's key in the
' session, and the click handler then redirects to the same page, so the next request reads them
' from there. SaveDirtyData and ClearDirtyData must name the same keys, and RestoreDirtyData needs
' the dropdowns filled before it runs.
Imports System.Web.Mail
Imports System.Web.UI.WebControls

Partial Public Class ComponentFinances
    Inherits System.Web.UI.Page

''' <summary>
''' Text boxes share one pattern. Text that is blank after trimming removes its key, so a box the
''' user emptied is not refilled on return. Otherwise the untrimmed text is stored, so "  12 " is
''' saved with its spaces.
''' </summary>
Private Sub SaveDirtyData()

    ' Errors are trapped only when Tracing is exactly "False". An error then jumps to TheExit and
    ' ends the method quietly, keeping the fields already saved and skipping the rest. With any
    ' other Tracing value, the error reaches the caller.
    If Session("Tracing") = "False" Then
        On Error GoTo TheExit
    End If

    'Save all of the dirty data to the session.

    'This is necessary because often the user will want to specify criteria for the list
    '(or to include a new record). To specify the criteria, the user must often visit
    'other pages to fill in additional options. When the user clicks back to this
    'page, all of the previously specified criteria would normally be lost. This
    'voids that problem by storing any user-entered data in the ASP SESSION object
    'while the SESSION is active. All of the web server sessions are guaranteed to
    'be destroyed when the web server is restarted. When the user logs off of the
    'application, the web client SESSION is still active. Therefore, certain steps
    'must be taken to destroy all of the SESSION values.

    'Note that HTML session variables are automatically destroyed when this session is
    'terminated by the web server. This occurs when the user is inactive for a
    'predetermined amount of time (usually 20 minutes) OR the web server is
    'is restarted. See the ASP webconfig file to change the default session timeout
    'value.

    'The list of session variables here should match the list of session variables
    'in the 'ClearDirtyData' module.


    If Not IsNothing(Session("RecordLockComponentID")) Then
        ' When a RecordLockComponentID exists, it overwrites ComponentID. When there is none,
        ' ComponentID keeps whatever it held before.
        Session.Remove("ComponentID")
        Session.Add("ComponentID", Session("RecordLockComponentID"))
    End If

    'If the user entered something in a textbox, save it here ... this will not overrun
    'what is stored in the database - it will be an entry that the user was making.

    If Trim(PONumber.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_PONumber")
        Session.Add("ComponentFinance_PONumber", PONumber.Text)
    Else
        Session.Remove("ComponentFinance_PONumber")
    End If

    If Trim(PurchaseDate.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_PurchaseDate")
        Session.Add("ComponentFinance_PurchaseDate", PurchaseDate.Text)
    Else
        Session.Remove("ComponentFinance_PurchaseDate")
    End If

    If Trim(CostDate.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_CostDate")
        Session.Add("ComponentFinance_CostDate", CostDate.Text)
    Else
        Session.Remove("ComponentFinance_CostDate")
    End If

    If Trim(ProjectNumber.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_PRNumber")
        ' The ProjectNumber box is saved under the PRNumber key, and RestoreDirtyData and
        ' ClearDirtyData use that same key, so a rename must touch all three.
        Session.Add("ComponentFinance_PRNumber", ProjectNumber.Text)
    Else
        Session.Remove("ComponentFinance_PRNumber")
    End If

    If Trim(InvoiceNumber.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_InvoiceNumber")
        Session.Add("ComponentFinance_InvoiceNumber", InvoiceNumber.Text)
    Else
        Session.Remove("ComponentFinance_InvoiceNumber")
    End If

    ' SelectedItem is Nothing when a list has no items, so that case is checked before the
    ' text is read.
    If Not IsNothing(CostCategory.SelectedItem) AndAlso Trim(CostCategory.SelectedItem.Text).Length <> 0 Then
        ' Each dropdown stores both the text and the value of its selected item, but
        ' RestoreDirtyData reads back only the value. Unlike the text boxes there is no Else
        ' branch, so an empty or blank selection leaves the pair saved earlier in place.
        Session.Remove("ComponentFinance_CostCategory_Text")
        Session.Add("ComponentFinance_CostCategory_Text", CostCategory.SelectedItem.Text)
        Session.Remove("ComponentFinance_CostCategory_Value")
        Session.Add("ComponentFinance_CostCategory_Value", CostCategory.SelectedItem.Value)
    End If

    If Not IsNothing(CostTerm.SelectedItem) AndAlso Trim(CostTerm.SelectedItem.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_CostTerm_Text")
        Session.Add("ComponentFinance_CostTerm_Text", CostTerm.SelectedItem.Text)
        Session.Remove("ComponentFinance_CostTerm_Value")
        Session.Add("ComponentFinance_CostTerm_Value", CostTerm.SelectedItem.Value)
    End If

    If Trim(Description.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_Description")
        Session.Add("ComponentFinance_Description", Description.Text)
    Else
        Session.Remove("ComponentFinance_Description")
    End If

    If Not IsNothing(CostCenterCode.SelectedItem) AndAlso Trim(CostCenterCode.SelectedItem.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_CostCenterCode_Text")
        Session.Add("ComponentFinance_CostCenterCode_Text", CostCenterCode.SelectedItem.Text)
        Session.Remove("ComponentFinance_CostCenterCode_Value")
        Session.Add("ComponentFinance_CostCenterCode_Value", CostCenterCode.SelectedItem.Value)
    End If

    If Not IsNothing(BudgetCode.SelectedItem) AndAlso Trim(BudgetCode.SelectedItem.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_BudgetCode_Text")
        Session.Add("ComponentFinance_BudgetCode_Text", BudgetCode.SelectedItem.Text)
        Session.Remove("ComponentFinance_BudgetCode_Value")
        Session.Add("ComponentFinance_BudgetCode_Value", BudgetCode.SelectedItem.Value)
    End If

    If Not IsNothing(AccountingCode.SelectedItem) AndAlso Trim(AccountingCode.SelectedItem.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_AccountingCode_Text")
        Session.Add("ComponentFinance_AccountingCode_Text", AccountingCode.SelectedItem.Text)
        Session.Remove("ComponentFinance_AccountingCode_Value")
        Session.Add("ComponentFinance_AccountingCode_Value", AccountingCode.SelectedItem.Value)
    End If

    If Not IsNothing(CostType.SelectedItem) AndAlso Trim(CostType.SelectedItem.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_CostType_Text")
        Session.Add("ComponentFinance_CostType_Text", CostType.SelectedItem.Text)
        Session.Remove("ComponentFinance_CostType_Value")
        Session.Add("ComponentFinance_CostType_Value", CostType.SelectedItem.Value)
    End If

    If Trim(UnitPrice.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_UnitPrice")
        Session.Add("ComponentFinance_UnitPrice", UnitPrice.Text)
    Else
        Session.Remove("ComponentFinance_UnitPrice")
    End If

    If Trim(SalesTax.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_SalesTax")
        Session.Add("ComponentFinance_SalesTax", SalesTax.Text)
    Else
        Session.Remove("ComponentFinance_SalesTax")
    End If

    If Trim(CostAmount.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_CostAmount")
        Session.Add("ComponentFinance_CostAmount", CostAmount.Text)
    Else
        Session.Remove("ComponentFinance_CostAmount")
    End If

    If Trim(Currency.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_Currency")
        Session.Add("ComponentFinance_Currency", Currency.Text)
    Else
        Session.Remove("ComponentFinance_Currency")
    End If

    If Not IsNothing(CostCenterName.SelectedItem) AndAlso Trim(CostCenterName.SelectedItem.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_CostCenterName_Text")
        Session.Add("ComponentFinance_CostCenterName_Text", CostCenterName.SelectedItem.Text)
        Session.Remove("ComponentFinance_CostCenterName_Value")
        Session.Add("ComponentFinance_CostCenterName_Value", CostCenterName.SelectedItem.Value)
    End If

    ' These four fields have no Else branch either. A blank box keeps the earlier session value,
    ' and RestoreDirtyData will later put that old value back into the box.
    If Trim(LastModifiedDate.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_LastModifiedDate")
        Session.Add("ComponentFinance_LastModifiedDate", LastModifiedDate.Text)
    End If

    If Trim(LastModifiedBy.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_LastModifiedBy")
        Session.Add("ComponentFinance_LastModifiedBy", LastModifiedBy.Text)
    End If

    If Trim(SubmitDate.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_SubmitDate")
        Session.Add("ComponentFinance_SubmitDate", SubmitDate.Text)
    End If

    If Trim(Submitter.Text).Length <> 0 Then
        Session.Remove("ComponentFinance_Submitter")
        Session.Add("ComponentFinance_Submitter", Submitter.Text)
    End If

' Both the normal end of the method and a trapped error arrive here, and there is no cleanup step.
TheExit:

End Sub

''' <summary>
''' Session.Remove does nothing for a key that is absent, so every key is removed without checking
''' whether it was set. ComponentID and HighlightedComponentFinanceID go too, so the next visit
''' starts with no component chosen and no row highlighted. DBID and the bare CostTerm key are also
''' removed, although SaveDirtyData writes neither.
''' </summary>
Private Sub ClearDirtyData()

    Session.Remove("ComponentID")
    Session.Remove("HighlightedComponentFinanceID")

    Session.Remove("ComponentFinance_PONumber")
    Session.Remove("ComponentFinance_PurchaseDate")
    Session.Remove("ComponentFinance_PRNumber")
    Session.Remove("ComponentFinance_InvoiceNumber")
    Session.Remove("ComponentFinance_CostCategory_Text")
    Session.Remove("ComponentFinance_CostCategory_Value")
    Session.Remove("ComponentFinance_Description")
    Session.Remove("ComponentFinance_CostCenterCode_Text")
    Session.Remove("ComponentFinance_CostCenterCode_Value")
    Session.Remove("ComponentFinance_BudgetCode_Text")
    Session.Remove("ComponentFinance_BudgetCode_Value")
    Session.Remove("ComponentFinance_AccountingCode_Text")
    Session.Remove("ComponentFinance_AccountingCode_Value")
    Session.Remove("ComponentFinance_CostType_Text")
    Session.Remove("ComponentFinance_CostType_Value")
    Session.Remove("ComponentFinance_UnitPrice")
    Session.Remove("ComponentFinance_SalesTax")
    Session.Remove("ComponentFinance_CostAmount")
    Session.Remove("ComponentFinance_Currency")
    Session.Remove("ComponentFinance_CostDate")
    Session.Remove("ComponentFinance_CostCenterName_Text")
    Session.Remove("ComponentFinance_CostCenterName_Value")
    Session.Remove("ComponentFinance_CostTerm")
    Session.Remove("ComponentFinance_CostTerm_Text")
    Session.Remove("ComponentFinance_CostTerm_Value")
    Session.Remove("ComponentFinance_LastModifiedDate")
    Session.Remove("ComponentFinance_LastModifiedBy")
    Session.Remove("ComponentFinance_Submitter")
    Session.Remove("ComponentFinance_SubmitDate")
    Session.Remove("ComponentFinance_DBID")

End Sub

''' <summary>
''' Each control is set only when its key is present in the session, so a missing key leaves the
''' control as it already is. The dropdowns must already hold their items, because selection works
''' by finding the stored value in the item list.
''' </summary>
Private Sub RestoreDirtyData()

    If Not IsNothing(Session("ComponentFinance_PONumber")) Then
        PONumber.Text = Session("ComponentFinance_PONumber")
    End If

    If Not IsNothing(Session("ComponentFinance_PurchaseDate")) Then
        PurchaseDate.Text = Session("ComponentFinance_PurchaseDate")
    End If

    If Not IsNothing(Session("ComponentFinance_PRNumber")) Then
        ' The value under the PRNumber key goes into the ProjectNumber box, matching how
        ' SaveDirtyData stored it.
        ProjectNumber.Text = Session("ComponentFinance_PRNumber")
    End If

    If Not IsNothing(Session("ComponentFinance_InvoiceNumber")) Then
        InvoiceNumber.Text = Session("ComponentFinance_InvoiceNumber")
    End If

    If Not IsNothing(Session("ComponentFinance_CostCategory_Value")) Then
        ' FindByValue returns Nothing when no item has the stored value, and IndexOf(Nothing)
        ' gives -1. Setting SelectedIndex to -1 clears the selection. For example, a stored "7" in
        ' a list holding only "3" and "5" leaves the list with nothing selected, not with its old
        ' choice.
        CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(Session("ComponentFinance_CostCategory_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_Description")) Then
        Description.Text = Session("ComponentFinance_Description")
    End If

    If Not IsNothing(Session("ComponentFinance_CostCenterCode_Value")) Then
        CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(Session("ComponentFinance_CostCenterCode_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_BudgetCode_Value")) Then
        BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(Session("ComponentFinance_BudgetCode_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_AccountingCode_Value")) Then
        AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(Session("ComponentFinance_AccountingCode_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_CostType_Value")) Then
        CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(Session("ComponentFinance_CostType_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_UnitPrice")) Then
        UnitPrice.Text = Session("ComponentFinance_UnitPrice")
    End If

    If Not IsNothing(Session("ComponentFinance_SalesTax")) Then
        SalesTax.Text = Session("ComponentFinance_SalesTax")
    End If

    If Not IsNothing(Session("ComponentFinance_CostAmount")) Then
        CostAmount.Text = Session("ComponentFinance_CostAmount")
    End If

    If Not IsNothing(Session("ComponentFinance_Currency")) Then
        Currency.Text = Session("ComponentFinance_Currency")
    End If

    If Not IsNothing(Session("ComponentFinance_CostDate")) Then
        CostDate.Text = Session("ComponentFinance_CostDate")
    End If

    If Not IsNothing(Session("ComponentFinance_CostCenterName_Value")) Then
        CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(Session("ComponentFinance_CostCenterName_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_CostTerm_Value")) Then
        CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(Session("ComponentFinance_CostTerm_Value")))
    End If

    If Not IsNothing(Session("ComponentFinance_CostAmount")) Then
        CostAmount.Text = Session("ComponentFinance_CostAmount")
    End If

    If Not IsNothing(Session("ComponentFinance_LastModifiedBy")) Then
        LastModifiedBy.Text = Session("ComponentFinance_LastModifiedBy")
    End If

    If Not IsNothing(Session("ComponentFinance_LastModifiedDate")) Then
        LastModifiedDate.Text = Session("ComponentFinance_LastModifiedDate")
    End If

    If Not IsNothing(Session("ComponentFinance_Submitter")) Then
        Submitter.Text = Session("ComponentFinance_Submitter")
    End If

    If Not IsNothing(Session("ComponentFinance_SubmitDate")) Then
        SubmitDate.Text = Session("ComponentFinance_SubmitDate")
    End If

    If Not IsNothing(Session("ComponentFinance_DBID")) Then
        ' This key is read here and removed by ClearDirtyData, but SaveDirtyData in this class
        ' never writes it.
        DBID.Text = Session("ComponentFinance_dbid")
    End If

End Sub

''' <summary>
''' Runs when the grid's pager is used. It sets the new page index first, so BindData runs against
''' the new page, and it keeps the index in the session so it can be read again on a later request.
''' </summary>
Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

    DataGrid1.CurrentPageIndex = e.NewPageIndex
    Session.Remove("ComponentFinancePageIndex")
    Session.Add("ComponentFinancePageIndex", DataGrid1.CurrentPageIndex)
    ' The highlight is stored as a row position within a page, so it would point at a different
    ' record on the new page and is dropped.
    Session.Remove("HighlightedComponentFinanceID")
    BindData()

End Sub

''' <summary>
''' Handles grid commands. A FinanceID_Click records which row was chosen and reloads the page.
''' </summary>
Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

    Dim id As String, x As Object

    If Session("Tracing") = "False" Then
        On Error GoTo TheExit
    End If

    ' Any other command name falls through and does nothing.
    If e.CommandName = "FinanceID_Click" Then

        ' DataKeys is indexed by the row's position on the current page, so this gives the key of
        ' the clicked row's record.
        id = DataGrid1.DataKeys.Item(e.Item.ItemIndex())

        Session.Remove("HighlightedComponentFinanceID")
        ' The row position is stored, not the record key, which is why a page change must clear
        ' it.
        Session.Add("HighlightedComponentFinanceID", e.Item.ItemIndex)

        Session.Remove("RecordLockComponentFinanceID")
        Session.Add("RecordLockComponentFinanceID", id)

        x = Session("RecordLockComponentFinanceID")

        ' Redirects to this same page. Response.Redirect ends the current response, and the new
        ' request finds the highlight and the record key in the session.
        Response.Redirect("ComponentFinances.aspx")

    End If

TheExit:

End Sub

End Class
