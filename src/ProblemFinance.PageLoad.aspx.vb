' Code-behind for the page that shows and edits finance entries attached to one problem record.
' Page_Load runs the steps in a fixed order: it checks the login and sends away contact logins,
' fills each lookup dropdown once, and restores unsaved input when returning to the same problem.
' It then loads the selected finance row into the form on the first request, binds the grid and
' highlights the remembered row. Session values carry the problem ID, finance ID, language and
' search filter between requests, and the Application cache supplies the translated captions.
Imports System
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports System.Resources
Imports ADODB
Partial Public Class ProblemFinance
    Inherits System.Web.UI.Page

#Region "Page Load"

Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    ' When Tracing holds anything other than "False", no handler is armed and a runtime error
    ' surfaces unhandled instead of as a message box.
    If Session("Tracing") = "False" Then
        ' Any runtime error jumps to the handler at the end, so the remaining steps are skipped
        ' and the page renders as it stands, with the error shown.
        On Error GoTo CustomErrorHandler
    End If
    ' Contact logins are sent to their own console page, so the finance editor is only reached by
    ' other login types.
    If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
        Response.Redirect(Session("ConsolePage"))
    End If

    ' A stored non-zero LCID sets the session locale, which decides how dates and amounts written
    ' into the text boxes below are formatted.
    If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
        Session.LCID = Session("LCID")
    End If

    ' Cleared on every request so that a message from an earlier request does not reappear; the
    ' error handler may fill it again.
    ErrorMessage.Text = ""

    'Security Check
    If Session("LoggedIn") Is Nothing Then
        ' Any request without a login flag goes back to the login page, which is told that the
        ' session timed out.
        Response.Redirect("Login.aspx?SessionTimeout=True")
    End If

    ' Only outside referrers are recorded, so posting back or reloading this page does not
    ' overwrite the page the user came from.
    If Not Page.IsPostBack And Not IsNothing(Request.UrlReferrer) AndAlso InStr(Request.UrlReferrer.ToString, "ProblemFinance.aspx") < 1 Then
        Session.Remove("LastPage")
        Session.Add("LastPage", Request.UrlReferrer.ToString)
    End If

    SumLabel.Text = ""

    ' Tooltips and translation run only on the first request; later postbacks reuse what was set
    ' then.
    If Not Page.IsPostBack Then LoadToolTips()          'call tool tip loader

    If Session("Language") <> "English" And Not Page.IsPostBack Then Translate()    'translates page

    'Store as Local Variable
    Dim ID As String
    ' ID is the locked problem's ID, or empty when no problem is locked; it scopes the finance
    ' lookup and the dirty-data check.
    If Not IsNothing(Session("RecordLockProblemID")) Then
        ID = Session("RecordLockProblemID")
        ProblemFinanceLabel.Text = Application.Item(Session("Language") & " Finances for Problem") & " " & Session("RecordLockProblemID")
    Else : ID = ""
        ProblemFinancesLabel.Text = Application.Item(Session("Language") & " Problem Finances")
    End If

    ' One recordset variable is reused for every query below; each block assigns a new result and
    ' closes it before the next block.
    Dim MyRecordset As Recordset
    MyRecordset = New Recordset

    'dropdownlists
    If CostCategory.Items.Count < 1 Then
        CostCategory.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select Distinct Category FROM CostCategorization where EAModule='Problem' ORDER BY Category ASC", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        ' An empty result skips the loop and leaves only the blank item.
        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                CostCategory.Items.Add(New ListItem(MyRecordset.Fields("Category").Value, MyRecordset.Fields("Category").Value))
                MyRecordset.MoveNext()
            Loop
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If

    ' Same pattern as the category list, reading distinct cost types for the Problem module.
    If CostType.Items.Count < 1 Then
        CostType.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select Distinct Type FROM CostCategorization where EAModule='Problem' ORDER BY Type ASC", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                CostType.Items.Add(New ListItem(MyRecordset.Fields("Type").Value, MyRecordset.Fields("Type").Value))
                MyRecordset.MoveNext()
            Loop
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If

    ' Cost center codes follow the same fill pattern, with an automatic choice when only one
    ' exists.
    If CostCenterCode.Items.Count < 1 Then
        CostCenterCode.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select Distinct CostCenterCode FROM CostCenter where EAModule='Problem' ORDER BY CostCenterCode ASC", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                CostCenterCode.Items.Add(New ListItem(MyRecordset.Fields("CostCenterCode").Value, MyRecordset.Fields("CostCenterCode").Value))
                MyRecordset.MoveNext()
            Loop
            ' With exactly one code the list holds the blank plus that code (Count = 2), so index
            ' 1 preselects the only real choice; with 0 or 2+ codes the blank stays selected.
            If CostCenterCode.Items.Count = 2 Then CostCenterCode.SelectedIndex = 1
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If

    ' Cost center names are filled the same way and likewise preselected when there is just one.
    If CostCenterName.Items.Count < 1 Then
        CostCenterName.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select Distinct CostCenterName FROM CostCenter where EAModule='Problem' ORDER BY CostCenterName ASC", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                CostCenterName.Items.Add(New ListItem(MyRecordset.Fields("CostCenterName").Value, MyRecordset.Fields("CostCenterName").Value))
                MyRecordset.MoveNext()
            Loop
            If CostCenterName.Items.Count = 2 Then CostCenterName.SelectedIndex = 1
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If

    ' Budget codes use the same fill pattern and single-value preselection.
    If BudgetCode.Items.Count < 1 Then
        BudgetCode.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select Distinct BudgetCode FROM BudgetCode where EAModule='Problem' ORDER BY BudgetCode ASC", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                BudgetCode.Items.Add(New ListItem(MyRecordset.Fields("BudgetCode").Value, MyRecordset.Fields("BudgetCode").Value))
                MyRecordset.MoveNext()
            Loop
            If BudgetCode.Items.Count = 2 Then BudgetCode.SelectedIndex = 1
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If

    ' Accounting codes use the same fill pattern and single-value preselection.
    If AccountingCode.Items.Count < 1 Then
        AccountingCode.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select Distinct AccountingCode FROM AccountingCode where EAModule='Problem' ORDER BY AccountingCode  ASC", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                AccountingCode.Items.Add(New ListItem(MyRecordset.Fields("AccountingCode").Value, MyRecordset.Fields("AccountingCode").Value))
                MyRecordset.MoveNext()
            Loop
            If AccountingCode.Items.Count = 2 Then AccountingCode.SelectedIndex = 1
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If

    ' This query has no DISTINCT or ORDER BY, so the terms appear in the order and with any
    ' repeats the query returns.
    If CostTerm.Items.Count < 1 Then
        CostTerm.Items.Add("")
        Dim Temp = CreateObject("EasyAccess.biz")

        With Temp
            MyRecordset = .EASelect( _
                "Select CostTerm FROM CostTerm where EAModule='Problem'", _
                   Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        If Not MyRecordset.EOF Then
            MyRecordset.MoveFirst()
            Do While Not MyRecordset.EOF
                CostTerm.Items.Add(New ListItem(MyRecordset.Fields("CostTerm").Value, MyRecordset.Fields("CostTerm").Value))
                MyRecordset.MoveNext()
            Loop
            If CostTerm.Items.Count = 2 Then CostTerm.SelectedIndex = 1
        End If

        MyRecordset.Close()
        Temp = Nothing
    End If
    'end dropdownlists

    If Not Page.IsPostBack AndAlso Not IsNothing(Session("ProblemID")) And Session("ProblemID") = ID Then 'page initialize events for dirty return

        'execute dirty data loader
        RestoreDirtyData()

    End If

    SetLoginView()

    'Handle existing record display
    Dim Temp2 As Object
    Temp2 = Session("RecordLockProblemFinanceID")
    ' An existing finance row is loaded only on the first request; on postbacks the form keeps
    ' what the user typed.
    If Temp2 Is Nothing = False And Page.IsPostBack = False Then
        Dim Temp = CreateObject("EasyAccess.biz")
        With Temp
            ' The filter ties the row to the Problem module, the locked problem ID and the
            ' selected finance ID, ordered by FinanceID.
            MyRecordset = .EAget("Finance", "*", "EAModule = 'Problem' AND EAModuleID = " & ID & " AND FinanceID = " & Temp2, 99999, "FinanceID", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        ' The heading joins the translated words with the finance ID and the problem ID, for
        ' example "Finance" & 12 & " " & "for Problem" & 345.
        ProblemFinanceLabel.Text = Application.Item(Session("Language") & " Finance") & Temp2 & " " & _
            Application.Item(Session("Language") & " for Problem") & ID

        ' Each column is copied only when it is not DBNull, so a null column leaves that control
        ' at its current value.
        If Not MyRecordset.EOF Then
            If Not IsDBNull(MyRecordset.Fields("FinanceID").Value) Then
                DBID.Text = MyRecordset.Fields("FinanceID").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("PurchaseOrder").Value) Then
                PONumber.Text = MyRecordset.Fields("PurchaseOrder").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("PurchaseDate").Value) Then
                PurchaseDate.Text = MyRecordset.Fields("PurchaseDate").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("ProjectNumber").Value) Then
                ProjectNumber.Text = MyRecordset.Fields("ProjectNumber").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("InvoiceNumber").Value) Then
                InvoiceNumber.Text = MyRecordset.Fields("InvoiceNumber").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("CostCategory").Value) Then
                ' When the stored value is not in the list, FindByValue returns Nothing, IndexOf
                ' gives -1 and the dropdown is left with no selection.
                CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(MyRecordset.Fields("CostCategory").Value))
            End If
            If Not IsDBNull(MyRecordset.Fields("Description").Value) Then
                Description.Text = MyRecordset.Fields("Description").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("CostCenterCode").Value) Then
                CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(MyRecordset.Fields("CostCenterCode").Value))
            End If
            If Not IsDBNull(MyRecordset.Fields("BudgetCode").Value) Then
                BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(MyRecordset.Fields("BudgetCode").Value))
            End If
            If Not IsDBNull(MyRecordset.Fields("AccountingCode").Value) Then
                AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(MyRecordset.Fields("AccountingCode").Value))
            End If
            Dim Temp3 As New ADODB.Recordset
            If Not IsDBNull(MyRecordset.Fields("CostType").Value) Then
                CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(MyRecordset.Fields("CostType").Value))
            End If
            If Not IsDBNull(MyRecordset.Fields("UnitPrice").Value) Then
                UnitPrice.Text = MyRecordset.Fields("UnitPrice").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("SalesTax").Value) Then
                SalesTax.Text = MyRecordset.Fields("SalesTax").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("CostAmount").Value) Then
                ' The stored cost amount is shown as saved; it is not recomputed here from unit
                ' price and sales tax.
                CostAmount.Text = MyRecordset.Fields("CostAmount").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("Currency").Value) Then
                Currency.Text = MyRecordset.Fields("Currency").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("CostTerm").Value) Then
                CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(MyRecordset.Fields("CostTerm").Value))
            End If
            If Not IsDBNull(MyRecordset.Fields("CostDate").Value) Then
                CostDate.Text = MyRecordset.Fields("CostDate").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("CostCenterName").Value) Then
                CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(MyRecordset.Fields("CostCenterName").Value))
            End If
            If Not IsDBNull(MyRecordset.Fields("Submitter").Value) Then
                Submitter.Text = MyRecordset.Fields("Submitter").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("CreateDate").Value) Then
                SubmitDate.Text = MyRecordset.Fields("CreateDate").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("LastModifiedDate").Value) Then
                LastModifiedDate.Text = MyRecordset.Fields("LastModifiedDate").Value
            End If
            If Not IsDBNull(MyRecordset.Fields("LastModifiedBy").Value) Then
                LastModifiedBy.Text = MyRecordset.Fields("LastModifiedBy").Value
            End If
        End If
        MyRecordset.Close()
        Temp = Nothing
        ' The save button is relabelled with the translated "Modify" caption because an existing
        ' record is being edited.
        SaveFinance.Text = Application.Item(Session("Language") & " Modify")
    End If

    ' A default filter for the locked problem is stored only when none exists, so a filter already
    ' kept in the session is preserved.
    If IsNothing(Session("ProblemFinanceSearchCriteria")) Then
        Session.Add("ProblemFinanceSearchCriteria", "EAModuleID = " & Session("RecordLockProblemID") & " and EAModule = 'Problem'")
    End If
    BindData()

    If Not IsNothing(Session("HighlightedProblemFinanceID")) Then 'Set highlighted problem

        'Turn on the selected row in the grid.
        DataGrid1.SelectedIndex = Session("HighlightedProblemFinanceID")     'Highlight the idSelectedRow
        ' SelectedItem is only available after SelectedIndex is set, so these colour changes must
        ' follow that assignment.
        DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
        DataGrid1.SelectedItem.ForeColor = Drawing.Color.White

    End If

' A trapped error ends the load and its description is shown.
CustomErrorHandler:
    ' Redirects raise ThreadAbortException, which is skipped so that a normal redirect shows no
    ' message. Otherwise the error text goes into a VBScript MsgBox: each double quote is doubled
    ' to fit the script string, and CR and LF become spaces to keep the call on one line.
    If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbCritical, """ & Session("MsgBoxTitle") & """</script>"
End Sub

#End Region

End Class
