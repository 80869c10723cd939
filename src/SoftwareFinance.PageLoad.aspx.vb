' Handles the first and later loads of the software finance page. It turns away contact logins and
' expired sessions, records the referring page, and sets translated labels. It fills the lookup
' drop-downs from a late-bound business object, and on a first visit fills the edit form from the
' locked finance record. Session values link it to other pages: RecordLockSoftwareID and
' RecordLockSoftwareFinanceID choose the record, SoftwareFinanceSearchCriteria and
' SoftwareFinancesPageIndex drive the grid, and HighlightedSoftwareFinanceID marks a row. Option
' Strict Off lets the calls on the Object-typed business instance and the implicit conversions of
' Session values compile.
Option Strict Off
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class SoftwareFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postback or not. Most of the work is gated either by IsPostBack or by
    ''' a list still being empty, so repeated postbacks mostly just rebind the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        If Session("Tracing") = "False" Then
            ' With tracing off, any runtime error below jumps to Err_Renamed, the rest of the
            ' load is skipped and a message is shown. With tracing on or unset, errors propagate.
            On Error GoTo Err_Renamed
        End If

        'Redirect Contacts who bypass to login
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            ' Redirect with one argument ends the response, so no other step of the load runs for
            ' a contact login.
            Response.Redirect(Session("ConsolePage"))
        End If

        ' Label text is kept in view state, so it is cleared here to stop an earlier message from
        ' carrying over; the handler at the end may set it again.
        ErrorMessage.Text = ""

        If Not IsNothing(Session("LCID")) Then
            ' A stored LCID of 0 is skipped and the session keeps its current locale. Any other
            ' value sets the culture that later formats the dates and amounts written into the
            ' form.
            If Session("LCID") <> 0 Then
                Session.LCID = Session("LCID")
            End If
        End If

        ' Without the LoggedIn marker the user is sent to the login page, with SessionTimeout=True
        ' in the query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' InStr returns 0 when the referrer does not contain SoftwareFinance.aspx, so "< 1" means
        ' another page. LastPage therefore keeps the last outside page and is not overwritten by
        ' postbacks or self-links.
        If Not Page.IsPostBack AndAlso Not IsNothing(Request.UrlReferrer) AndAlso InStr(Request.UrlReferrer.ToString, "SoftwareFinance.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        'Label Translations
        If Not IsNothing(Session("CurrentSoftware")) Then
            ' Text is looked up in Application by language plus the English phrase, for example
            ' "French Finances for Software", and the current software name is appended.
            SoftwareFinancingLabel.Text = Application(Session("Language") & " Finances for Software") & " " & Session("CurrentSoftware")
        Else
            SoftwareFinancingLabel.Text = Application(Session("Language") & " Software Finances")
        End If

        SumLabel.Text = ""

        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        ' Translation runs only on the first load and only for sessions whose language is not
        ' English.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' Holds the locked software ID, or "" when none is set; the last step compares it with
        ' SoftwareID to decide whether saved form values are restored.
        Dim DirtySoftwareID As String

        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            DirtySoftwareID = Session("RecordLockSoftwareID")
        Else
            DirtySoftwareID = ""
        End If

        ' Add any static list values if not previously loaded
        Dim rs As New ADODB.Recordset
        ' Each lookup list is queried only while it is empty, so when view state keeps its items
        ' the query runs once per visit. The blank first item lets the field stay unselected.
        If CostCategory.Items.Count < 1 Then
            CostCategory.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            ' The select call takes the SQL text plus the login type, login ID and session ID, and
            ' returns an ADODB recordset that is read forward with MoveNext until EOF.
            rs = objBiz.EASelect("Select Distinct Category FROM CostCategorization where EAModule='Software' ORDER BY Category ASC", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    CostCategory.Items.Add(New ListItem(rs.Fields("Category").Value, rs.Fields("Category").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If CostType.Items.Count < 1 Then
            CostType.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EASelect("Select Distinct Type FROM CostCategorization where EAModule='Software' ORDER BY Type ASC", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    CostType.Items.Add(New ListItem(rs.Fields("Type").Value, rs.Fields("Type").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If CostCenterCode.Items.Count < 1 Then
            CostCenterCode.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EASelect("Select Distinct CostCenterCode FROM CostCenter where EAModule='Software' ORDER BY CostCenterCode ASC", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    CostCenterCode.Items.Add(New ListItem(rs.Fields("CostCenterCode").Value, rs.Fields("CostCenterCode").Value))
                    rs.MoveNext()
                End While
                ' A Count of 2 means the blank item plus exactly one real code, so that single
                ' code is preselected at index 1. The same rule is used for cost center name,
                ' budget code and accounting code.
                If CostCenterCode.Items.Count = 2 Then
                    CostCenterCode.SelectedIndex = 1
                End If
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If CostCenterName.Items.Count < 1 Then
            CostCenterName.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EASelect("Select Distinct CostCenterName FROM CostCenter where EAModule='Software' ORDER BY CostCenterName ASC", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    CostCenterName.Items.Add(New ListItem(rs.Fields("CostCenterName").Value, rs.Fields("CostCenterName").Value))
                    rs.MoveNext()
                End While
                If CostCenterName.Items.Count = 2 Then
                    CostCenterName.SelectedIndex = 1
                End If
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If BudgetCode.Items.Count < 1 Then
            BudgetCode.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EASelect("Select Distinct BudgetCode FROM BudgetCode where EAModule='Software' ORDER BY BudgetCode ASC", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    BudgetCode.Items.Add(New ListItem(rs.Fields("BudgetCode").Value, rs.Fields("BudgetCode").Value))
                    rs.MoveNext()
                End While
                If BudgetCode.Items.Count = 2 Then
                    BudgetCode.SelectedIndex = 1
                End If
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If AccountingCode.Items.Count < 1 Then
            AccountingCode.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EASelect("Select Distinct AccountingCode FROM AccountingCode where EAModule='Software' ORDER BY AccountingCode  ASC", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    AccountingCode.Items.Add(New ListItem(rs.Fields("AccountingCode").Value, rs.Fields("AccountingCode").Value))
                    rs.MoveNext()
                End While
                If AccountingCode.Items.Count = 2 Then
                    AccountingCode.SelectedIndex = 1
                End If
            End If
            rs.Close()
            objBiz = Nothing
        End If

        If CostTerm.Items.Count < 1 Then
            CostTerm.Items.Add("")
            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            ' Unlike the other lists, this query has no DISTINCT or ORDER BY, so terms appear in
            ' whatever order, and with whatever repeats, the data source returns.
            rs = objBiz.EASelect("Select CostTerm FROM CostTerm where EAModule='Software'", _
                Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    CostTerm.Items.Add(New ListItem(rs.Fields("CostTerm").Value, rs.Fields("CostTerm").Value))
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            objBiz = Nothing
        End If

        'Set Permissions for Control Access
        SetLoginView()

        Dim FinanceID As Object = Session("RecordLockSoftwareFinanceID")

        ' And evaluates both sides. The form is filled only on the first load, so on postbacks the
        ' values the user typed are left in place.
        If Not FinanceID Is Nothing And Not Page.IsPostBack Then

            Dim objBiz As Object
            objBiz = CreateObject("EasyAccess.biz")
            ' The filter text is built from the locked software ID and the finance ID. Only the
            ' first returned row is read, and DBNull fields leave their controls unchanged.
            rs = objBiz.EAget("Finance", "*", "EAModule = 'Software' AND EAModuleID = " & Session("RecordLockSoftwareID") & " AND FinanceID = " & FinanceID, 99999, "FinanceID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                If Not IsDBNull(rs.Fields("FinanceID").Value) Then
                    DBID.Text = rs.Fields("FinanceID").Value
                End If
                If Not IsDBNull(rs.Fields("PurchaseOrder").Value) Then
                    PONumber.Text = rs.Fields("PurchaseOrder").Value
                End If
                If Not IsDBNull(rs.Fields("PurchaseDate").Value) Then
                    PurchaseDate.Text = rs.Fields("PurchaseDate").Value
                End If
                If Not IsDBNull(rs.Fields("ProjectNumber").Value) Then
                    ProjectNumber.Text = rs.Fields("ProjectNumber").Value
                End If
                If Not IsDBNull(rs.Fields("InvoiceNumber").Value) Then
                    InvoiceNumber.Text = rs.Fields("InvoiceNumber").Value
                End If
                If Not IsDBNull(rs.Fields("CostCategory").Value) Then
                    ' When a stored value is not in the list, FindByValue gives Nothing, IndexOf
                    ' then gives -1, and a SelectedIndex of -1 clears the selection. The same
                    ' pattern is used for each drop-down below.
                    CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(rs.Fields("CostCategory").Value))
                End If
                If Not IsDBNull(rs.Fields("Description").Value) Then
                    Description.Text = rs.Fields("Description").Value
                End If
                If Not IsDBNull(rs.Fields("CostCenterCode").Value) Then
                    CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(rs.Fields("CostCenterCode").Value))
                End If
                If Not IsDBNull(rs.Fields("BudgetCode").Value) Then
                    BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(rs.Fields("BudgetCode").Value))
                End If
                If Not IsDBNull(rs.Fields("AccountingCode").Value) Then
                    AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(rs.Fields("AccountingCode").Value))
                End If
                Dim CostCategoryRecordset As New ADODB.Recordset
                If Not IsDBNull(rs.Fields("CostType").Value) Then
                    CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(rs.Fields("CostType").Value))
                End If
                If Not IsDBNull(rs.Fields("UnitPrice").Value) Then
                    UnitPrice.Text = rs.Fields("UnitPrice").Value
                End If
                If Not IsDBNull(rs.Fields("SalesTax").Value) Then
                    SalesTax.Text = rs.Fields("SalesTax").Value
                End If
                If Not IsDBNull(rs.Fields("CostAmount").Value) Then
                    CostAmount.Text = rs.Fields("CostAmount").Value
                End If
                If Not IsDBNull(rs.Fields("Currency").Value) Then
                    Currency.Text = rs.Fields("Currency").Value
                End If
                If Not IsDBNull(rs.Fields("CostTerm").Value) Then
                    ' The stored term is shown by renaming the blank first item instead of
                    ' selecting a matching entry, so it appears even when it is not one of the
                    ' listed terms.
                    CostTerm.Items(0).Text = rs.Fields("CostTerm").Value
                End If
                If Not IsDBNull(rs.Fields("CostDate").Value) Then
                    CostDate.Text = rs.Fields("CostDate").Value
                End If
                If Not IsDBNull(rs.Fields("CostCenterName").Value) Then
                    CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(rs.Fields("CostCenterName").Value))
                End If
                If Not IsDBNull(rs.Fields("Submitter").Value) Then
                    Submitter.Text = rs.Fields("Submitter").Value
                End If
                If Not IsDBNull(rs.Fields("CreateDate").Value) Then
                    SubmitDate.Text = rs.Fields("CreateDate").Value
                End If
                If Not IsDBNull(rs.Fields("LastModifiedDate").Value) Then
                    LastModifiedDate.Text = rs.Fields("LastModifiedDate").Value
                End If
                If Not IsDBNull(rs.Fields("LastModifiedBy").Value) Then
                    LastModifiedBy.Text = rs.Fields("LastModifiedBy").Value
                End If
            End If
            rs.Close()
            objBiz = Nothing
            ' Once an existing record is loaded, the save button shows the session language's text
            ' for Modify.
            SaveFinance.Text = Application(Session("Language") & " Modify")
        End If

        If IsNothing(Session("SoftwareFinanceSearchCriteria")) Then
            ' The default grid filter covers every finance row of the locked software. It is set
            ' only when absent, so a filter already stored in the session is kept.
            Session.Add("SoftwareFinanceSearchCriteria", "EAModuleID = " & Session("RecordLockSoftwareID") & " and EAModule = 'Software'")
        End If

        If Not IsNothing(Session("SoftwareFinancesPageIndex")) Then
            ' The stored page index is applied before BindData so the grid opens on the page last
            ' viewed.
            DataGrid1.CurrentPageIndex = Session("SoftwareFinancesPageIndex")
        End If

        BindData()

        If Not IsNothing(Session("HighlightedSoftwareFinanceID")) Then
            ' The stored value is used as a row index within the bound page. If it falls outside
            ' that page's rows, SelectedItem is Nothing, and the color lines raise an error that
            ' goes to the handler when tracing is off.
            DataGrid1.SelectedIndex = CType(Session("HighlightedSoftwareFinanceID"), System.Int32)
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
        End If

        If Not Page.IsPostBack Then
            ' Stored form values are restored only on the first load, and only when the current
            ' SoftwareID equals the locked software ID. This runs after the database values and
            ' the grid are loaded.
            If Not IsNothing(Session("SoftwareID")) And Session("SoftwareID") = DirtySoftwareID Then
                RestoreDirtyData()
            End If
        End If

Err_Renamed:
        ' This label is reached both by the error jump and by normal fall-through. Err.Number is 0
        ' unless an error was trapped, so the message appears only after a trapped error.
        If Err.Number <> 0 Then
            ErrorMessage.Text = "An error occurred while loading this page."
        End If

    End Sub

End Class
