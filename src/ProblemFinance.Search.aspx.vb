' Provides a search page for finance records. Search_Click combines the filled text boxes and
' drop-down lists into one filter expression, stores it in session under
' ProblemFinanceSearchCriteria and then calls BindData. Running a row's FinanceID_Click command in
' DataGrid1 stores that row's index and data key in session and redirects to ProblemFinance.aspx.
' ClearDirtyData and RestoreDirtyData share a set of ProblemFinance_* session keys: the first
' deletes them and the second copies any that exist back into the form controls. Each method
' installs its silent error trap only when Session("Tracing") equals "False".
Partial Public Class ProblemFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Removes the ProblemID and HighlightedProblemFinanceID keys and the ProblemFinance field
    ''' keys, so none of them can be restored into the form later. Removing a key that is absent
    ''' does nothing, so this can run on any request.
    ''' </summary>
    Private Sub ClearDirtyData()

        ' When Tracing is "False", any run-time error jumps to PageError and the sub ends quietly.
        ' With any other value the error is raised normally and can be seen while tracing. The
        ' same pattern opens every method here.
        If (Session("Tracing") = "False") Then
            On Error GoTo PageError
        End If
        Session.Remove("ProblemID")
        Session.Remove("HighlightedProblemFinanceID")
        Session.Remove("ProblemFinance_PONumber")
        Session.Remove("ProblemFinancePurchaseDate")
        Session.Remove("ProblemFinance_PRNumber")
        Session.Remove("ProblemFinance_InvoiceNumber")
        Session.Remove("ProblemFinance_CostCategory_Text")
        Session.Remove("ProblemFinance_CostCategory_Value")
        Session.Remove("ProblemFinance_Description")
        Session.Remove("ProblemFinance_CostCenterCode_Text")
        Session.Remove("ProblemFinance_CostCenterCode_Value")
        Session.Remove("ProblemFinance_BudgetCode_Text")
        Session.Remove("ProblemFinance_BudgetCode_Value")
        Session.Remove("ProblemFinance_AccountingCode_Text")
        Session.Remove("ProblemFinance_AccountingCode_Value")
        Session.Remove("ProblemFinance_CostType_Text")
        Session.Remove("ProblemFinance_CostType_Value")
        Session.Remove("ProblemFinance_UnitPrice")
        Session.Remove("ProblemFinance_SalesTax")
        Session.Remove("ProblemFinance_CostAmount")
        Session.Remove("ProblemFinance_Currency")
        Session.Remove("ProblemFinance_CostDate")
        Session.Remove("ProblemFinance_CostCenterName_Text")
        Session.Remove("ProblemFinance_CostCenterName_Value")
        Session.Remove("ProblemFinance_CostTerm")
        Session.Remove("ProblemFinance_LastModifiedDate")
        Session.Remove("ProblemFinance_LastModifiedBy")
        Session.Remove("ProblemFinance_Submitter")
        Session.Remove("ProblemFinance_SubmitDate")
        Session.Remove("ProblemFinance_DBID")

        Exit Sub

' Reached only through the trap above. Keys removed before the failure stay removed and the rest
' stay in session.
PageError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Copies each saved session value back into its control and skips keys that are Nothing, so
    ''' those controls keep their current contents. Text boxes take the stored string directly,
    ''' while drop-down lists are matched by item value.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If (Session("Tracing") = "False") Then
            On Error GoTo PageError
        End If

        If (Not IsNothing(Session("ProblemFinance_PONumber"))) Then
            PONumber.Text = Session("ProblemFinance_PONumber")
        End If
        If (Not IsNothing(Session("ProblemFinance_PurchaseDate"))) Then
            PurchaseDate.Text = Session("ProblemFinance_PurchaseDate")
        End If

        If (Not IsNothing(Session("ProblemFinance_PRNumber"))) Then
            ProjectNumber.Text = Session("ProblemFinance_PRNumber")
        End If

        If (Not IsNothing(Session("ProblemFinance_InvoiceNumber"))) Then
            InvoiceNumber.Text = Session("ProblemFinance_InvoiceNumber")
        End If

        If (Not IsNothing(Session("ProblemFinance_CostCategory_Value"))) Then
            ' FindByValue returns Nothing when no item carries the saved value. IndexOf then gives
            ' -1, so the list ends with no selection instead of keeping its previous one.
            CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(Session("ProblemFinance_CostCategory_Value")))
        End If

        If (Not IsNothing(Session("ProblemFinance_Description"))) Then
            Description.Text = Session("ProblemFinance_Description")
        End If

        If (Not IsNothing(Session("ProblemFinance_CostCenterCode_Value"))) Then
            CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(Session("ProblemFinance_CostCenterCode_Value")))
        End If

        If (Not IsNothing(Session("ProblemFinance_BudgetCode_Value"))) Then
            BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(Session("ProblemFinance_BudgetCode_Value")))
        End If

        If (Not IsNothing(Session("ProblemFinance_AccountingCode_Value"))) Then
            AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(Session("ProblemFinance_AccountingCode_Value")))
        End If

        If (Not IsNothing(Session("ProblemFinance_CostType_Value"))) Then
            CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(Session("ProblemFinance_CostType_Value")))
        End If

        If (Not IsNothing(Session("ProblemFinance_UnitPrice"))) Then
            UnitPrice.Text = Session("ProblemFinance_UnitPrice")
        End If
        If (Not IsNothing(Session("ProblemFinance_SalesTax"))) Then
            SalesTax.Text = Session("ProblemFinance_SalesTax")
        End If
        If (Not IsNothing(Session("ProblemFinance_CostAmount"))) Then
            CostAmount.Text = Session("ProblemFinance_CostAmount")
        End If
        If (Not IsNothing(Session("ProblemFinance_Currency"))) Then
            Currency.Text = Session("ProblemFinance_Currency")
        End If
        If (Not IsNothing(Session("ProblemFinance_CostDate"))) Then
            CostDate.Text = Session("ProblemFinance_CostDate")
        End If

        If (Not IsNothing(Session("ProblemFinance_CostCenterName_Value"))) Then
            CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(Session("ProblemFinance_CostCenterName_Value")))
        End If

        If (Not IsNothing(Session("ProblemFinance_CostTerm_Value"))) Then
            ' Unlike the other lists, this changes the display text of whichever CostTerm item is
            ' currently selected rather than choosing an item by value. The test reads the _Value
            ' key but the text comes from ProblemFinance_CostTerm.
            CostTerm.SelectedItem.Text = Session("ProblemFinance_CostTerm")
        End If

        If (Not IsNothing(Session("ProblemFinance_CostAmount"))) Then
            CostAmount.Text = Session("ProblemFinance_CostAmount")
        End If

        If (Not IsNothing(Session("ProblemFinance_LastModifiedBy"))) Then
            LastModifiedBy.Text = Session("ProblemFinance_LastModifiedBy")
        End If
        If (Not IsNothing(Session("ProblemFinance_LastModifiedDate"))) Then
            LastModifiedDate.Text = Session("ProblemFinance_LastModifiedDate")
        End If
        If (Not IsNothing(Session("ProblemFinance_Submitter"))) Then
            Submitter.Text = Session("ProblemFinance_Submitter")
        End If
        If (Not IsNothing(Session("ProblemFinance_SubmitDate"))) Then
            SubmitDate.Text = Session("ProblemFinance_SubmitDate")
        End If
        If (Not IsNothing(Session("ProblemFinance_DBID"))) Then
            DBID.Text = Session("ProblemFinance_dbid")
        End If

        Exit Sub

' Controls filled before a failure keep their restored values, and the remaining controls stay as
' they were.
PageError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Acts only on the FinanceID_Click command; any other command name falls straight through to
    ''' Exit Sub and leaves session untouched.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If (Session("Tracing") = "False") Then
            On Error GoTo PageError
        End If

        If (e.CommandName = "FinanceID_Click") Then

            Dim ID As String

            'get the key ID
            ID = DataGrid1.DataKeys.Item(e.Item.ItemIndex)

            'clear out any previously selected rows in the session state
            Session.Remove("HighlightedProblemFinanceID")
            ' Stores the row's position within the grid items, for example 2 for the third row
            ' shown, which is separate from the record key held in ID.
            Session.Add("HighlightedProblemFinanceID", e.Item.ItemIndex)
            'set the ID into the session state so we know what active record is
            'being displayed.
            Session.Remove("RecordLockProblemFinanceID")
            ' ID is the key value the grid holds for the clicked row, converted to a String by the
            ' declaration above. It is saved under its own key so the next page can tell which
            ' record is active.
            Session.Add("RecordLockProblemFinanceID", ID)

            Dim RecordLockProblemFinanceID As Object

            'make sure ot read from session state first instead of from the object just in
            'case its holding a member variable value
            RecordLockProblemFinanceID = Session("RecordLockProblemFinanceID")

            ' Both session keys are written before this call, so they are already in place when
            ' the redirected request arrives. Response.Redirect ends this request, so nothing
            ' after it runs for this command.
            Response.Redirect("ProblemFinance.aspx")

        End If

        Exit Sub

' An error before the redirect leaves the user on this page, with any session keys written so far
' kept.
PageError:
        Exit Sub

    End Sub

    ''' <summary>
    ''' Builds one filter string from every filled input, joining clauses with " And " in the order
    ''' of the code below, not the order of the controls on screen.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Search.Click

        If (Session("Tracing") = "False") Then
            On Error GoTo PageError
        End If

        ' searchFilter starts empty, so each block checks it: the first clause is used as is and
        ' every later clause is prefixed with conjunctionFilter.
        Dim searchFilter As String
        Dim conjunctionFilter As String

        searchFilter = ""
        conjunctionFilter = " And "

        ' Text inputs are trimmed, single quotes are doubled and the value is wrapped in %
        ' wildcards for a substring match. For example, PONumber " 12'3 " becomes PurchaseOrder
        ' LIKE '%12''3%'.
        If (Trim(PONumber.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "PurchaseOrder LIKE '%" & Replace(Trim(PONumber.Text), "'", "''") & "%'"
            End If
        End If


        ' Dates get an exact comparison against the text as typed, after trimming and quote
        ' doubling. No date parsing or reformatting happens here.
        If (Trim(PurchaseDate.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "PurchaseDate = '" & Replace(Trim(PurchaseDate.Text), "'", "''") & "'"
            End If
        End If


        If (Trim(ProjectNumber.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "ProjectNumber LIKE '%" & Replace(Trim(ProjectNumber.Text), "'", "''") & "%'"
            End If
        End If


        If (Trim(InvoiceNumber.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "InvoiceNumber LIKE '%" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "%'"
            End If
        End If


        ' Drop-down lists contribute their SelectedItem.Value, and an item whose value is blank or
        ' only spaces adds no clause. If a list has no selected item, reading Value raises an
        ' error; with tracing off this goes to PageError and no search runs.
        If (Trim(CostCategory.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostCategory ='" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If (Trim(Description.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "Description LIKE '%" & Replace(Trim(Description.Text), "'", "''") & "%'"
            End If
        End If


        If (Trim(CostCenterCode.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostCenterCode ='" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If (Trim(BudgetCode.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "BudgetCode ='" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If (Trim(AccountingCode.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "AccountingCode ='" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If (Trim(CostType.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostType ='" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        ' Amount fields use the same LIKE wildcard form as the text fields, so the typed value
        ' acts as a substring pattern rather than a numeric comparison.
        If (Trim(UnitPrice.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "UnitPrice LIKE '%" & Replace(Trim(UnitPrice.Text), "'", "''") & "%'"
            End If
        End If


        If (Trim(SalesTax.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "SalesTax LIKE '%" & Replace(Trim(SalesTax.Text), "'", "''") & "%'"
            End If
        End If


        If (Trim(CostAmount.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostAmount LIKE '%" & Replace(Trim(CostAmount.Text), "'", "''") & "%'"
            End If
        End If


        If (Trim(Currency.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "Currency LIKE '%" & Replace(Trim(Currency.Text), "'", "''") & "%'"
            End If
        End If


        If (Trim(CostCenterName.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostCenterName ='" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        If (Trim(CostTerm.SelectedItem.Value).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostTerm ='" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
            End If
        End If


        ' CostDate is matched exactly, in the same way as PurchaseDate.
        If (Trim(CostDate.Text).Length <> 0) Then
            If (searchFilter = "") Then
                searchFilter = "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            Else
                searchFilter = searchFilter & conjunctionFilter & "CostDate = '" & Replace(Trim(CostDate.Text), "'", "''") & "'"
            End If
        End If

        ' With every input empty the filter becomes the always-true 1=1, so all rows match instead
        ' of leaving an empty expression.
        If (searchFilter = "") Then
            searchFilter = "1=1"
        End If

        ' Remove then Add replaces any earlier criteria before BindData runs. For example,
        ' PONumber 12 with CostType A stores "PurchaseOrder LIKE '%12%' And CostType ='A'".
        Session.Remove("ProblemFinanceSearchCriteria")
        Session.Add("ProblemFinanceSearchCriteria", searchFilter)

        'now call the bind routine with the new search filters in effect
        Call BindData()

        Exit Sub

' An error while building the filter skips both the session update and BindData, so the criteria
' from the previous search stay in session.
PageError:
        Exit Sub

    End Sub

End Class
