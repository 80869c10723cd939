' Keeps the asset finance form's entries in the session between requests. SaveDirtyData copies
' non-blank control values into "AssetFinance_*" keys, and RestoreDirtyData writes them back: text
' boxes get the stored text, and dropdowns have their item chosen by the stored value.
' ClearDirtyData removes these keys along with AssetID. The grid click handler stores the clicked
' row's index and data key in the session, then redirects to AssetFinance.aspx so the next request
' can read them. For dropdowns, RestoreDirtyData only takes effect once their items are loaded,
' because each match is searched for in the current item list.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports Crystaldecisions.CrystalReports.Engine
Imports Crystaldecisions.Shared
Imports System.Web.UI.WebControls.DataGrid
Imports System.Web.UI.HtmlControls
Partial Public Class AssetFinance
    Inherits System.Web.UI.Page

    '----------------------------------------------------------------------------------
    ''	Function:		SaveDirtyData
    '	Parameters:		None
    '   Description:	Looks into the UI elements of interest, checks if they have some value,
    '					and throws it in the session variables so as to to persist and finally save it in the database.
    '	Date			Reason
    '	02-02-2005		Introduced lock check for record.
    '----------------------------------------------------------------------------------
    Private Sub SaveDirtyData()

        'This part of the code makes sure that the Outlook Bar redirects to the correct ID

        If Not IsNothing(Session("RecordLockAssetID")) Then
            ' Copies RecordLockAssetID into AssetID, so any code that reads AssetID afterwards
            ' sees the locked record's ID. RecordLockAssetID itself is left in the session.
            Session.Remove("AssetID")
            Session.Add("AssetID", Session("RecordLockAssetID"))
        End If

        ' The PO number is always saved, so emptying the field replaces the earlier value. For the
        ' other fields Trim(...).Length is used as a condition, so any nonzero length counts as True.
        ' A field that is empty or holds only spaces is skipped, and whatever value the session
        ' already had for it stays in place.
        If Not IsNothing(PONumber.Text) Then
            Session.Remove("AssetFinance_PONumber")
            Session.Add("AssetFinance_PONumber", PONumber.Text)
        End If

        ' Option Strict Off lets the Integer length act as the condition. For example, "   " trims
        ' to "" with length 0 and is skipped, while " 12/01/05 " trims to length 8 and is saved.
        ' The value stored is the untrimmed Text, spaces included.
        If Trim(PurchaseDate.Text).Length Then
            Session.Remove("AssetFinance_PurchaseDate")
            Session.Add("AssetFinance_PurchaseDate", PurchaseDate.Text)
        End If

        If Trim(CostDate.Text).Length Then
            Session.Remove("AssetFinance_CostDate")
            Session.Add("AssetFinance_CostDate", CostDate.Text)
        End If

        If Trim(ProjectNumber.Text).Length Then
            Session.Remove("AssetFinance_PRNumber")
            Session.Add("AssetFinance_PRNumber", ProjectNumber.Text)
        End If

        If Trim(InvoiceNumber.Text).Length Then
            Session.Remove("AssetFinance_InvoiceNumber")
            Session.Add("AssetFinance_InvoiceNumber", InvoiceNumber.Text)
        End If

        ' Both the display text and the value are stored. RestoreDirtyData selects the item by the
        ' _Value key only, so the value is what must still match an item when the list is rebuilt.
        If Trim(CostCategory.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_CostCategory_Text")
            Session.Add("AssetFinance_CostCategory_Text", CostCategory.SelectedItem.Text)
            Session.Remove("AssetFinance_CostCategory_Value")
            Session.Add("AssetFinance_CostCategory_Value", CostCategory.SelectedItem.Value)
        End If

        If Trim(CostTerm.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_CostTerm_Text")
            Session.Add("AssetFinance_CostTerm_Text", CostTerm.SelectedItem.Text)
            Session.Remove("AssetFinance_CostTerm_Value")
            Session.Add("AssetFinance_CostTerm_Value", CostTerm.SelectedItem.Value)
        End If

        If Trim(Description.Text).Length Then
            Session.Remove("AssetFinance_Description")
            Session.Add("AssetFinance_Description", Description.Text)
        End If

        If Trim(CostCenterCode.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_CostCenterCode_Text")
            Session.Add("AssetFinance_CostCenterCode_Text", CostCenterCode.SelectedItem.Text)
            Session.Remove("AssetFinance_CostCenterCode_Value")
            Session.Add("AssetFinance_CostCenterCode_Value", CostCenterCode.SelectedItem.Value)
        End If

        ' The same rule applies to every dropdown below. If the selected item's text is blank,
        ' neither its _Text nor its _Value key is touched, so a value saved earlier survives the
        ' next restore.
        If Trim(BudgetCode.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_BudgetCode_Text")
            Session.Add("AssetFinance_BudgetCode_Text", BudgetCode.SelectedItem.Text)
            Session.Remove("AssetFinance_BudgetCode_Value")
            Session.Add("AssetFinance_BudgetCode_Value", BudgetCode.SelectedItem.Value)
        End If

        If Trim(AccountingCode.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_AccountingCode_Text")
            Session.Add("AssetFinance_AccountingCode_Text", AccountingCode.SelectedItem.Text)
            Session.Remove("AssetFinance_AccountingCode_Value")
            Session.Add("AssetFinance_AccountingCode_Value", AccountingCode.SelectedItem.Value)
        End If

        If Trim(CostType.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_CostType_Text")
            Session.Add("AssetFinance_CostType_Text", CostType.SelectedItem.Text)
            Session.Remove("AssetFinance_CostType_Value")
            Session.Add("AssetFinance_CostType_Value", CostType.SelectedItem.Value)
        End If

        ' The price, tax and amount fields are kept as the raw text typed in. Nothing is parsed or
        ' checked here, so a value such as "abc" is stored as is.
        If Trim(UnitPrice.Text).Length Then
            Session.Remove("AssetFinance_UnitPrice")
            Session.Add("AssetFinance_UnitPrice", UnitPrice.Text)
        End If

        If Trim(SalesTax.Text).Length Then
            Session.Remove("AssetFinance_SalesTax")
            Session.Add("AssetFinance_SalesTax", SalesTax.Text)
        End If

        If Trim(CostAmount.Text).Length Then
            Session.Remove("AssetFinance_CostAmount")
            Session.Add("AssetFinance_CostAmount", CostAmount.Text)
        End If

        If Trim(Currency.Text).Length Then
            Session.Remove("AssetFinance_Currency")
            Session.Add("AssetFinance_Currency", Currency.Text)
        End If

        If Trim(CostCenterName.SelectedItem.Text).Length Then
            Session.Remove("AssetFinance_CostCenterName_Text")
            Session.Add("AssetFinance_CostCenterName_Text", CostCenterName.SelectedItem.Text)
            Session.Remove("AssetFinance_CostCenterName_Value")
            Session.Add("AssetFinance_CostCenterName_Value", CostCenterName.SelectedItem.Value)
        End If

        ' The last-modified and submitter fields are saved like any other text field. A value
        ' already in a control is carried through the session and written back by
        ' RestoreDirtyData.
        If Trim(LastModifiedDate.Text).Length Then
            Session.Remove("AssetFinance_LastModifiedDate")
            Session.Add("AssetFinance_LastModifiedDate", LastModifiedDate.Text)
        End If

        If Trim(LastModifiedBy.Text).Length Then
            Session.Remove("AssetFinance_LastModifiedBy")
            Session.Add("AssetFinance_LastModifiedBy", LastModifiedBy.Text)
        End If

        If Trim(SubmitDate.Text).Length Then
            Session.Remove("AssetFinance_SubmitDate")
            Session.Add("AssetFinance_SubmitDate", SubmitDate.Text)
        End If

        If Trim(Submitter.Text).Length Then
            Session.Remove("AssetFinance_Submitter")
            Session.Add("AssetFinance_Submitter", Submitter.Text)
        End If

    End Sub
    '----------------------------------------------------------------------------------
    ''	Function:   ClearDirtyData
    '	Parameters: None
    '	Returns:    None
    '   Date:		31 January 2005
    '	Description:	Removes the session variables held for this form.
    ''----------------------------------------------------------------------------------
    Private Sub ClearDirtyData()

        ' Removing AssetID here undoes the copy made at the top of SaveDirtyData.
        ' RecordLockAssetID and HighlightedAssetFinanceID are not removed by this method.
        Session.Remove("AssetID")
        Session.Remove("AssetFinance_PONumber")
        Session.Remove("AssetFinance_PurchaseDate")
        Session.Remove("AssetFinance_PRNumber")
        Session.Remove("AssetFinance_InvoiceNumber")
        Session.Remove("AssetFinance_CostCategory_Text")
        Session.Remove("AssetFinance_CostCategory_Value")
        Session.Remove("AssetFinance_Description")
        Session.Remove("AssetFinance_CostCenterCode_Text")
        Session.Remove("AssetFinance_CostCenterCode_Value")
        Session.Remove("AssetFinance_BudgetCode_Text")
        Session.Remove("AssetFinance_BudgetCode_Value")
        Session.Remove("AssetFinance_AccountingCode_Text")
        Session.Remove("AssetFinance_AccountingCode_Value")
        Session.Remove("AssetFinance_CostType_Text")
        Session.Remove("AssetFinance_CostType_Value")
        Session.Remove("AssetFinance_UnitPrice")
        Session.Remove("AssetFinance_SalesTax")
        Session.Remove("AssetFinance_CostAmount")
        Session.Remove("AssetFinance_Currency")
        Session.Remove("AssetFinance_CostDate")
        Session.Remove("AssetFinance_CostCenterName_Text")
        Session.Remove("AssetFinance_CostCenterName_Value")
        Session.Remove("AssetFinance_CostTerm_Text")
        Session.Remove("AssetFinance_CostTerm_Value")
        Session.Remove("AssetFinance_LastModifiedDate")
        Session.Remove("AssetFinance_LastModifiedBy")
        Session.Remove("AssetFinance_Submitter")
        Session.Remove("AssetFinance_SubmitDate")
        ' AssetFinance_DBID is removed here and read by RestoreDirtyData, but SaveDirtyData never
        ' writes it.
        Session.Remove("AssetFinance_DBID")

    End Sub

    '----------------------------------------------------------------------------------
    ''	Function:		RestoreDirtyData
    '	Parameters:		None
    '   Description:	Checks to see if the Session variable pertaining to particular
    '					control is nonempty. If it is then it is accessed to restore
    '					the state of each control.
    '   Date			Reason
    '   24/01/05		Code cleanup
    '----------------------------------------------------------------------------------
    Private Sub RestoreDirtyData()

        ' IsNothing only tests whether the key exists. An empty string stored for the PO number is
        ' still restored, which blanks the field on purpose.
        If Not IsNothing(Session("AssetFinance_PONumber")) Then
            PONumber.Text = Session("AssetFinance_PONumber")
        End If

        If Not IsNothing(Session("AssetFinance_PurchaseDate")) Then
            PurchaseDate.Text = Session("AssetFinance_PurchaseDate")
        End If

        If Not IsNothing(Session("AssetFinance_PRNumber")) Then
            ProjectNumber.Text = Session("AssetFinance_PRNumber")
        End If

        If Not IsNothing(Session("AssetFinance_InvoiceNumber")) Then
            InvoiceNumber.Text = Session("AssetFinance_InvoiceNumber")
        End If

        If Not IsNothing(Session("AssetFinance_CostCategory_Value")) Then
            ' FindByValue returns Nothing when no item has the stored value. IndexOf(Nothing) then
            ' gives -1, and assigning -1 clears the selection. For example, if "7" was saved but
            ' the list now holds only "1" to "5", no item is selected. The session Object is
            ' converted to String implicitly under Option Strict Off.
            CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(Session("AssetFinance_CostCategory_Value")))
        End If


        If Not IsNothing(Session("AssetFinance_Description")) Then
            Description.Text = Session("AssetFinance_Description")
        End If
        If Not IsNothing(Session("AssetFinance_CostCenterCode_Value")) Then
            CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(Session("AssetFinance_CostCenterCode_Value")))
        End If

        If Not IsNothing(Session("AssetFinance_BudgetCode_Value")) Then
            BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(Session("AssetFinance_BudgetCode_Value")))
        End If
        If Not IsNothing(Session("AssetFinance_AccountingCode_Value")) Then
            AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(Session("AssetFinance_AccountingCode_Value")))
        End If
        If Not IsNothing(Session("AssetFinance_CostType_Value")) Then
            CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(Session("AssetFinance_CostType_Value")))
        End If

        If Not IsNothing(Session("AssetFinance_UnitPrice")) Then
            UnitPrice.Text = Session("AssetFinance_UnitPrice")
        End If

        If Not IsNothing(Session("AssetFinance_SalesTax")) Then
            SalesTax.Text = Session("AssetFinance_SalesTax")
        End If

        If Not IsNothing(Session("AssetFinance_CostAmount")) Then
            CostAmount.Text = Session("AssetFinance_CostAmount")
        End If

        If Not IsNothing(Session("AssetFinance_Currency")) Then
            Currency.Text = Session("AssetFinance_Currency")
        End If

        If Not IsNothing(Session("AssetFinance_CostDate")) Then
            CostDate.Text = Session("AssetFinance_CostDate")
        End If

        If Not IsNothing(Session("AssetFinance_CostCenterName_Value")) Then
            ' Cost centre name and code are restored independently, each from its own _Value key.
            ' Nothing here keeps the two dropdowns consistent with each other.
            CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(Session("AssetFinance_CostCenterName_Value")))
        End If

        If Not IsNothing(Session("AssetFinance_CostTerm_Value")) Then
            CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(Session("AssetFinance_CostTerm_Value")))
        End If

        If Not IsNothing(Session("AssetFinance_CostAmount")) Then
            CostAmount.Text = Session("AssetFinance_CostAmount")
        End If

        If Not IsNothing(Session("AssetFinance_LastModifiedBy")) Then
            LastModifiedBy.Text = Session("AssetFinance_LastModifiedBy")
        End If

        If Not IsNothing(Session("AssetFinance_LastModifiedDate")) Then
            LastModifiedDate.Text = Session("AssetFinance_LastModifiedDate")
        End If

        If Not IsNothing(Session("AssetFinance_Submitter")) Then
            Submitter.Text = Session("AssetFinance_Submitter")
        End If

        If Not IsNothing(Session("AssetFinance_SubmitDate")) Then
            SubmitDate.Text = Session("AssetFinance_SubmitDate")
        End If

        If Not IsNothing(Session("AssetFinance_DBID")) Then
            ' The key is tested as "AssetFinance_DBID" but read as "AssetFinance_dbid". ASP.NET
            ' session keys are compared without regard to case, so both spellings reach the same
            ' entry.
            DBID.Text = Session("AssetFinance_dbid")
        End If

    End Sub
    '----------------------------------------------------------------------------------
    '   Procedure:      DataGrid1_Click
    '	Parameters:		Not used
    '	Returns:		None
    '   Date:           01/31/05
    '   Description:	Event handler for a click on a finance record in the grid
    '----------------------------------------------------------------------------------
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' Errors are trapped only when the session holds the exact string "False". If Tracing is
        ' missing, Nothing = "False" compares as "" = "False", which is False, so no handler is
        ' installed and errors propagate.
        If Session("Tracing") = "False" Then
            ' With the handler active, any runtime error jumps straight to HandleError at the end
            ' of the method, which does nothing. The remaining steps are skipped and no message is
            ' shown.
            On Error GoTo HandleError
        End If
        ' Only this command name is handled. Any other grid command falls through to the empty
        ' label and has no effect.
        If e.CommandName = "FinanceID_Click" Then
            'Get the text of the cell. This will give the ID of the record which is clicked on.
            Dim ID As String = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))

            ' Select Case False runs the branch whose expression is False, so this acts as "if the
            ' key exists". For example, with HighlightedAssetFinanceID = 3 in the session,
            ' IsNothing returns False, the case matches, and the old index is removed before the
            ' new one is added.
            Select Case False
                Case IsNothing(Session("HighlightedAssetFinanceID"))
                    'This line removes the highlighting from the last item that the user clicked.
                    Session.Remove("HighlightedAssetFinanceID")
            End Select

            'This line the index to the session object.
            Session.Add("HighlightedAssetFinanceID", e.Item.ItemIndex)
            'The following lines fill the id of the record
            'in the session object so that the form can go in read only or write mode.
            Session.Remove("RecordLockAssetFinanceID")
            ' ID is the clicked row's DataKeys entry, not cell text, so it stays correct even if
            ' the visible columns change. Both the highlight index and the lock ID are written
            ' before the redirect so they carry over into the next request.
            Session.Add("RecordLockAssetFinanceID", ID)

            'Response.Redirect to the asset finance form to read the records.
            Response.Redirect("AssetFinance.aspx")
        End If
' This label is also reached by normal fall-through. It is the single exit point for both the
' success path and the trapped-error path.
HandleError:
    End Sub

End Class
