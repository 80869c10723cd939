Imports System.Math
Imports ADODB


Partial Public Class ComponentFinances
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Tracing") = "False" Then
            On Error GoTo ComponentFinances_Page_Load_Error
        End If

        ' Contact logins are sent to the console page before any other work. The session value
        ' decides the target page.
        If (Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact") Then
            Response.Redirect(Session("ConsolePage"))
            Exit Sub
        End If

        ErrorMessage.Text = ""

        Dim User As Object
        Dim RecordSet As Recordset
        Dim RecordSet2 As Recordset

        ' A session LCID of zero counts as unset. Any other value becomes the session culture,
        ' which governs how dates and numbers are shown here and how CDate and IsNumeric read them
        ' when saving.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Response.Redirect ends the response by raising ThreadAbortException, so a request
        ' without a LoggedIn value stops here.
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
       
        ' The referring page is recorded only on the first request and only when it is not
        ' AssetFinance.aspx. InStr returns 0 when the text is absent, so "< 1" means the referrer
        ' is some other page. Remove followed by Add replaces any earlier value.
        If (Not Page.IsPostBack And Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString(), "AssetFinance.aspx") <1) Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString())
        End If

        If Not IsNothing(Session("CurrentComponent")) Then
            ' Label text is looked up by a key made of the session language plus a fixed phrase.
            ' The component name is added only when the session has one.
            ComponentFinanceLabel.Text = Application("Item")(Session("Language") & " Finances for Component") & " " & Session("CurrentComponent")
        Else
            ComponentFinanceLabel.Text = Application("Item")(Session("Language") & " Component Finances")
        End If

        SumLabel.Text = ""

        ' Tooltips are loaded and translation runs only on the first request, not on postbacks.
        ' Translation is skipped entirely for English.
        If Not Page.IsPostBack Then
            LoadToolTips()
        End If
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' This defaults to an empty string when the session has no value, so the comparison at the
        ' RestoreDirtyData check still works.
        Dim RecordLockComponentID As String
        If Not IsNothing(Session("RecordLockComponentID")) Then
            RecordLockComponentID = Session("RecordLockComponentID")
        Else
            RecordLockComponentID = ""
        End If

        RecordSet = New Recordset

        ' Each dropdown is queried only while it is empty, so postbacks keep the items they
        ' already hold and the user's selection. The blank first entry lets "no value" be chosen,
        ' and the save handler turns a blank value into NULL.
        If (CostCategory.Items.Count < 1) Then
            CostCategory.Items.Add("")
            User = CreateObject("EasyAccess.biz")
            ' DISTINCT and ORDER BY give one sorted entry per category, with the same text used as
            ' both display text and value.
            RecordSet = User.EASelect("Select Distinct Category FROM CostCategorization where EAModule='Component' ORDER BY Category ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    CostCategory.Items.Add(New ListItem(RecordSet.Fields("Category").Value, RecordSet.Fields("Category").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            ' Each recordset is closed before the variable is given the next query result.
            RecordSet.Close()
            User = Nothing
        End If

        If (CostType.Items.Count < 1) Then
            CostType.Items.Add("")
            User = CreateObject("EasyAccess.biz")
            RecordSet = User.EASelect("Select Distinct Type FROM CostCategorization where EAModule='Component' ORDER BY Type ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    CostType.Items.Add(New ListItem(RecordSet.Fields("Type").Value, RecordSet.Fields("Type").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            RecordSet.Close()
            User = Nothing
        End If

        If (CostCenterCode.Items.Count < 1) Then
            CostCenterCode.Items.Add("")
            User = CreateObject("EasyAccess.biz")
            ' Cost center, budget and accounting lists are filtered on EAModule 'Asset', while the
            ' category and type lists use 'Component'.
            RecordSet = User.EASelect("Select Distinct CostCenterCode FROM CostCenter where EAModule='Asset' ORDER BY CostCenterCode ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    CostCenterCode.Items.Add(New ListItem(RecordSet.Fields("CostCenterCode").Value, RecordSet.Fields("CostCenterCode").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            RecordSet.Close()
            User = Nothing
        End If

        If (CostCenterName.Items.Count < 1) Then
            CostCenterName.Items.Add("")
            User = CreateObject("EasyAccess.biz")
            RecordSet = User.EASelect("Select Distinct CostCenterName FROM CostCenter where EAModule='Asset' ORDER BY CostCenterName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    CostCenterName.Items.Add(New ListItem(RecordSet.Fields("CostCenterName").Value, RecordSet.Fields("CostCenterName").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            RecordSet.Close()
            User = Nothing
        End If
        

        If (BudgetCode.Items.Count < 1) Then
            BudgetCode.Items.Add("")
            User = CreateObject("EasyAccess.biz")
            RecordSet = User.EASelect("Select Distinct BudgetCode FROM BudgetCode where EAModule='Asset' ORDER BY BudgetCode ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    BudgetCode.Items.Add(New ListItem(RecordSet.Fields("BudgetCode").Value, RecordSet.Fields("BudgetCode").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            RecordSet.Close()
            User = Nothing
        End If

        If (AccountingCode.Items.Count < 1) Then
            AccountingCode.Items.Add("")
            User = CreateObject("EasyAccess.biz")
            RecordSet = User.EASelect("Select Distinct AccountingCode FROM AccountingCode where EAModule='Asset' ORDER BY AccountingCode  ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    AccountingCode.Items.Add(New ListItem(RecordSet.Fields("AccountingCode").Value, RecordSet.Fields("AccountingCode").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            RecordSet.Close()
            User = Nothing
        End If

        If (CostTerm.Items.Count < 1) Then
            CostTerm.Items.Add("")

            User = CreateObject("EasyAccess.biz")
            ' This query has neither DISTINCT nor ORDER BY, so the terms appear in the order the
            ' query returns them.
            RecordSet = User.EASelect("Select CostTerm FROM CostTerm where EAModule='Asset'", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If Not RecordSet.EOF Then
                RecordSet.MoveFirst()

                Do While Not (RecordSet.EOF)
                    CostTerm.Items.Add(New ListItem(RecordSet.Fields("CostTerm").Value, RecordSet.Fields("CostTerm").Value))
                    RecordSet.MoveNext()
                Loop
            End If
            RecordSet.Close()
            User = Nothing

        End If

        ' RestoreDirtyData runs only on a first request, only when an asset ID is present, and
        ' only when the session component matches the locked component.
        If Not (Page.IsPostBack) And (Not IsNothing(Session("AssetID")) And Session("ComponentID") = RecordLockComponentID) Then
            RestoreDirtyData()
        End If

        SetLoginView()

        Dim RecordLockComponentFinanceID As Object
        RecordLockComponentFinanceID = Session("RecordLockComponentFinanceID")

        ' The late-bound comparison with Nothing also treats an empty string as no record. The
        ' form is filled from the database only on a first request, so values typed before a
        ' postback are not overwritten.
        If Not (RecordLockComponentFinanceID = Nothing) And Not Page.IsPostBack Then
            'Open the Finance record from the database and populate the form.
            User = CreateObject("EasyAccess.biz")
            ' Both IDs are placed in the filter unquoted, so both session values are expected to
            ' be numeric. The FinanceID condition narrows the result to that one record.
            RecordSet = User.EAGet("Finance", "*", "EAModule = 'Component' AND EAModuleID = " & Session("RecordLockComponentID") & " AND FinanceID = " & RecordLockComponentFinanceID, 99999, "FinanceID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' If no row matches, the form keeps its current contents, but the button text is still
            ' changed to the modify label below.
            If Not RecordSet.EOF Then

                ' Each column is copied only when it is not DBNull, so a null column leaves its
                ' control as it was.
                If Not IsDBNull(RecordSet.Fields("FinanceID").Value) Then
                    DBID.Text = RecordSet.Fields("FinanceID").Value
                End If
                If Not IsDBNull(RecordSet.Fields("PurchaseOrder").Value) Then
                    PONumber.Text = RecordSet.Fields("PurchaseOrder").Value
                End If
                If Not IsDBNull(RecordSet.Fields("PurchaseDate").Value) Then
                    PurchaseDate.Text = RecordSet.Fields("PurchaseDate").Value
                End If
                If Not IsDBNull(RecordSet.Fields("ProjectNumber").Value) Then
                    ProjectNumber.Text = RecordSet.Fields("ProjectNumber").Value
                End If
                If Not IsDBNull(RecordSet.Fields("InvoiceNumber").Value) Then
                    InvoiceNumber.Text = RecordSet.Fields("InvoiceNumber").Value
                End If
                If Not IsDBNull(RecordSet.Fields("CostCategory").Value) Then
                    ' FindByValue returns Nothing when the stored value is not in the list.
                    ' IndexOf then gives -1, which clears the selection instead of raising an
                    ' error.
                    CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(RecordSet.Fields("CostCategory").Value))
                End If
                If Not IsDBNull(RecordSet.Fields("Description").Value) Then
                    Description.Text = RecordSet.Fields("Description").Value
                End If
                If Not IsDBNull(RecordSet.Fields("CostCenterCode").Value) Then
                    CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(RecordSet.Fields("CostCenterCode").Value))
                End If
                If Not IsDBNull(RecordSet.Fields("BudgetCode").Value) Then
                    BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(RecordSet.Fields("BudgetCode").Value))
                End If
                If Not IsDBNull(RecordSet.Fields("AccountingCode").Value) Then
                    AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(RecordSet.Fields("AccountingCode").Value))
                End If

                RecordSet2 = New Recordset

                If Not IsDBNull(RecordSet.Fields("CostType").Value) Then
                    CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(RecordSet.Fields("CostType").Value))
                End If

                If Not IsDBNull(RecordSet.Fields("UnitPrice").Value) Then
                    UnitPrice.Text = RecordSet.Fields("UnitPrice").Value
                End If

                If Not IsDBNull(RecordSet.Fields("SalesTax").Value) Then
                    SalesTax.Text = RecordSet.Fields("SalesTax").Value
                End If

                If Not IsDBNull(RecordSet.Fields("CostAmount").Value) Then
                    CostAmount.Text = RecordSet.Fields("CostAmount").Value
                End If

                If Not IsDBNull(RecordSet.Fields("Currency").Value) Then
                    Currency.Text = RecordSet.Fields("Currency").Value
                End If


                If Not IsDBNull(RecordSet.Fields("CostTerm").Value) Then
                    CostTerm.Items(0).Text = RecordSet.Fields("CostTerm").Value
                End If
                             
                If Not IsDBNull(RecordSet.Fields("CostDate").Value) Then
                    CostDate.Text = RecordSet.Fields("CostDate").Value
                End If

                If Not IsDBNull(RecordSet.Fields("CostCenterName").Value) Then
                    CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(RecordSet.Fields("CostCenterName").Value))
                End If

                If Not IsDBNull(RecordSet.Fields("Submitter").Value) Then
                    Submitter.Text = RecordSet.Fields("Submitter").Value
                End If
                If Not IsDBNull(RecordSet.Fields("CreateDate").Value) Then
                    SubmitDate.Text = RecordSet.Fields("CreateDate").Value
                End If
                If Not IsDBNull(RecordSet.Fields("LastModifiedDate").Value) Then
                    LastModifiedDate.Text = RecordSet.Fields("LastModifiedDate").Value
                End If
                If Not IsDBNull(RecordSet.Fields("LastModifiedBy").Value) Then
                    LastModifiedBy.Text = RecordSet.Fields("LastModifiedBy").Value
                End If
            End If
            RecordSet.Close()
            User = Nothing

            ' The save button shows the localized "Modify" label whenever an existing record was
            ' requested for editing.
            SaveFinance.Text = Application("Item")(Session("Language") & " Modify")
        End If

        ' Default criteria are stored only when the session has none, so criteria from an earlier
        ' request stay in place.
        If IsNothing(Session("AssetFinanceSearchCriteria")) Then
            Session.Add("AssetFinanceSearchCriteria", ("EAModuleID = " & Session("RecordLockComponentID") & " and EAModule = 'Component'"))
        End If

        If IsNothing(Session("ComponentFinanceSearchCriteria")) Then
            If Not IsNothing(Session("RecordLockComponentID")) Then
                Session.Add("ComponentFinanceSearchCriteria", ("EAModuleID = " & Session("RecordLockComponentID") & " and EAModule = 'Component'"))
            Else
                ' With no locked component, the criteria compare EAModuleID to an empty string.
                Session.Add("ComponentFinanceSearchCriteria", ("EAModuleID = '' and EAModule = 'Component'"))
            End If
        End If

        ' The saved page index is applied before BindData, which resets it to 0 when it points
        ' past the last page.
        If Not IsNothing(Session("ComponentFinancePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ComponentFinancePageIndex")
        End If

        ' BindData must run after the criteria and page index are set, because it reads the search
        ' criteria from the session and the page index from the grid.
        BindData()

        ' The stored value is used as a row position within the current page. If that position is
        ' past the rows bound, SelectedItem is Nothing and the next line raises an error.
        If Not IsNothing(Session("HighlightedComponentFinanceID")) Then
            DataGrid1.SelectedIndex = Session("HighlightedComponentFinanceID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If
        Exit Sub

ComponentFinances_Page_Load_Error:

    End Sub

End Class
