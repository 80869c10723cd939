Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports System.Web.Mail
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel

Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the finance entry for the current change. It checks the session and Create permission,
    ''' then validates the date and number fields. It builds "Column = value" assignment strings,
    ''' then inserts or updates depending on whether DBID already holds an ID. It runs the
    ''' notification and SLA checks on the saved record, stores its ID in session and reloads the
    ''' page.
    ''' </summary>
    Private Sub SaveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveFinance.Click
        ' Errors jump to PageError only when the Tracing session value is "False". Otherwise
        ' runtime errors are left unhandled, so the full error shows while tracing.
        If Session("Tracing") = "False" Then
            On Error GoTo PageError
        End If
        ' A missing LoggedIn value means the session has expired. Response.Redirect ends the
        ' request by aborting the thread, which is why PageError ignores ThreadAbortException.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        '*********************** Record Lock *****************************************************
        Dim cUserConflict As String
        Dim vExactConflict As Object
        Dim oBizObject As Object
        '*****************************************************************************************

        Dim submitterLoginID As String
        Dim lDBID As Object
        Dim financeWhereClause As String
        Dim loginID As String
        Dim financeID As Long
        Dim rst As ADODB.Recordset
        Dim cWorkDate As String
        Dim Input() As Object
        Dim financeRecordID As Object
        Dim oSaveObject As Object
        Dim PurchaseDateStamp As String
        'Create permission
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Change") Then
            ' Each message is looked up in Application under the session language followed by the
            ' English phrase. It is written out as a client-side VBScript MsgBox titled with the
            ' session's MsgBoxTitle.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " You do not have permission to Create a Change.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        '************************************************************************************************
        '* Check out lvalidation fields
        '************************************************************************************************

        If (Not (IsDate(CostDate.Text))) And (Not (Trim(CostDate.Text).Length = 0)) And (Not (IsNothing(CostDate.Text))) Then
            ' A bad date is rejected only when the text is not blank. Blank text passes here and
            ' is saved as NULL below. For example, "31/02/2020" is stopped, while "" is allowed.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Cost Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        If (Not (IsDate(PurchaseDate.Text))) And (Not (Trim(PurchaseDate.Text).Length = 0)) And (Not (IsNothing(PurchaseDate.Text))) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Purchase Date is not a correct Date format.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' The number checks also let blank input through, so an empty Unit Price, Sales Tax or
        ' Cost Amount is stored as NULL rather than rejected.
        If Trim(UnitPrice.Text) <> "" Then
            If Not (IsNumeric(UnitPrice.Text)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Unit Price is not a Number. Please specify a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If Trim(SalesTax.Text) <> "" Then
            If Not (IsNumeric(SalesTax.Text)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Sales Tax is not a Number. Please specify a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        If Trim(CostAmount.Text) <> "" Then
            If Not (IsNumeric(CostAmount.Text)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Cost Amount is not a Number. Please specify a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        'Check Selected Cost Center Code
        If IsNothing(CostCenterCode.SelectedItem) Then
            ' Cost Center Code is required. A dropdown with no selection and a selected item with
            ' blank text are both refused.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Cost Center Code.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If Trim(CostCenterCode.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Cost Center Code.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If
        'Create object
        rst = New ADODB.Recordset
        ' Slots 0 to 22 are filled; the rest of the 0 to 255 range stays Nothing. Slots 20 and 22
        ' also stay Nothing when LoginID is blank.
        ReDim Input(255)
        oBizObject = CreateObject("EasyAccess.biz")

        ' Each text value becomes a SQL fragment. Blank input gives the literal NULL, and anything
        ' else is trimmed and single-quoted with inner quotes doubled. For example, O'Brien
        ' becomes 'O''Brien'.
        If Trim(PONumber.Text).Length = 0 Then
            Input(0) = "PurchaseOrder = NULL"
        Else
            Input(0) = "PurchaseOrder = '" & Replace(Trim(PONumber.Text), "'", "''") & "'"
        End If
        If Trim(PurchaseDate.Text).Length <> 0 And IsDate(PurchaseDate.Text) Then
            cWorkDate = ""
            ' The date is written as year-month-day hour:minute:second with no zero padding. For
            ' example, 5 March 2024 14:07:09 gives '2024-3-5 14:7:9'. CDate reads the typed text
            ' using the server's current culture.
            cWorkDate = CStr(Year(CDate(PurchaseDate.Text))) & "-" & CStr(Month(CDate(PurchaseDate.Text))) & "-" & CStr(Day(CDate(PurchaseDate.Text))) & " " & CStr(Hour(CDate(PurchaseDate.Text))) & ":" & CStr(Minute(CDate(PurchaseDate.Text))) & ":" & CStr(Second(CDate(PurchaseDate.Text)))
            Input(1) = "PurchaseDate = '" & Trim(cWorkDate) & "'"
        Else
            Input(1) = "PurchaseDate = NULL"
        End If
        If Trim(ProjectNumber.Text).Length = 0 Then
            Input(2) = "ProjectNumber = NULL"
        Else
            Input(2) = "ProjectNumber = '" & Replace(Trim(ProjectNumber.Text), "'", "''") & "'"
        End If
        If Trim(InvoiceNumber.Text).Length = 0 Then
            Input(3) = "InvoiceNumber = NULL"
        Else
            Input(3) = "InvoiceNumber = '" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "'"
        End If
        ' This and the other dropdowns below read SelectedItem.Value directly, so they assume an
        ' item is selected. Only Cost Center Code is checked for that above.
        If Trim(CostCategory.SelectedItem.Value).Length = 0 Then
            Input(4) = "CostCategory = NULL"
        Else
            Input(4) = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(Description.Text).Length = 0 Then
            Input(5) = "Description = NULL"
        Else
            Input(5) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        End If
        If Trim(CostCenterCode.SelectedItem.Value).Length = 0 Then
            Input(6) = "CostCenterCode = NULL"
        Else
            Input(6) = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(BudgetCode.SelectedItem.Value).Length = 0 Then
            Input(7) = "BudgetCode = NULL"
        Else
            Input(7) = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(AccountingCode.SelectedItem.Value).Length = 0 Then
            Input(8) = "AccountingCode = NULL"
        Else
            Input(8) = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(CostType.SelectedItem.Value).Length = 0 Then
            Input(9) = "CostType = NULL"
        Else
            Input(9) = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(UnitPrice.Text).Length <> 0 And IsNumeric(Trim(UnitPrice.Text)) Then
            ' The value is parsed as Decimal and printed with the invariant culture, so the SQL
            ' always uses a dot. For example, "12,5" entered under a comma-decimal culture becomes
            ' 12.5.
            Input(10) = "UnitPrice = " & CDec(Trim(UnitPrice.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Input(10) = "UnitPrice = NULL"
        End If
        If Trim(SalesTax.Text).Length <> 0 And IsNumeric(Trim(SalesTax.Text)) Then
            Input(11) = "SalesTax = " & CDec(Trim(SalesTax.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Input(11) = "SalesTax = NULL"
        End If
        If Trim(CostAmount.Text).Length <> 0 And IsNumeric(Trim(CostAmount.Text)) Then
            Input(12) = "CostAmount = " & CDec(Trim(CostAmount.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Input(12) = "CostAmount = NULL"
        End If
        If Trim(Currency.Text).Length = 0 Then
            Input(13) = "Currency = NULL"
        Else
            Input(13) = "Currency = '" & Replace(Trim(Currency.Text), "'", "''") & "'"
        End If
        If Trim(CostDate.Text).Length <> 0 And (IsDate(CostDate.Text)) Then
            cWorkDate = ""
            cWorkDate = CStr(Year(CDate(CostDate.Text))) & "-" & CStr(Month(CDate(CostDate.Text))) & "-" & CStr(Day(CDate(CostDate.Text))) & " " & CStr(Hour(CDate(CostDate.Text))) & ":" & CStr(Minute(CDate(CostDate.Text))) & ":" & CStr(Second(CDate(CostDate.Text)))
            Input(14) = "CostDate = '" & Trim(cWorkDate) & "'"
        Else
            Input(14) = "CostDate = NULL"
        End If
        If Trim(CostCenterName.SelectedItem.Value).Length = 0 Then
            Input(15) = "CostCenterName = NULL"
        Else
            Input(15) = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
        End If
        If Trim(CostTerm.SelectedItem.Value).Length = 0 Then
            Input(16) = "CostTerm = NULL"
        Else
            Input(16) = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
        End If
        ' The finance row is linked to the change whose ID is held in the RecordLockChangeID
        ' session value. That ID is added unquoted, as a number.
        Input(17) = "EAModule = 'Change'"
        Input(18) = "EAModuleID = " & Session("RecordLockChangeID")


        cWorkDate = ""
        ' Now is read once so LastModifiedDate and, on insert, CreateDate get the same timestamp.
        Dim dtNow As Date = Date.Now
        cWorkDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
        Input(19) = "LastModifiedDate = '" & Trim(cWorkDate) & "'"
        If Trim(Session("LoginID")).Length <> 0 Then
            Input(20) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If
        ' An empty DBID means the record has not been saved yet. In that case it is inserted with
        ' CreateDate and Submitter. Otherwise the existing row is updated by FinanceID.
        If DBID.Text = "" Then

            If Trim(CStr(Date.Now)).Length <> 0 And (IsDate(Date.Now)) Then
                cWorkDate = ""
                cWorkDate = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                Input(21) = "CreateDate = '" & Trim(cWorkDate) & "'"
            Else
                Input(21) = "CreateDate = NULL"
            End If
            If Trim(Session("LoginID")).Length <> 0 Then
                Input(22) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            oSaveObject = CreateObject("EasyAccess.biz")
            ' The value EASave returns is kept in DBID as the new record's ID. The checks below
            ' and any later save on this page then use it.
            lDBID = oSaveObject.EASave("Finance", "FinanceID", Input, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = lDBID
        Else

            ' CLng raises an error if DBID holds non-numeric text. When trapping is on, that error
            ' reaches PageError.
            financeID = CLng(DBID.Text)
            financeWhereClause = "FinanceID = " & CStr(financeID)
            submitterLoginID = Replace(Trim(Session("LoginID")), "'", "''")
            oSaveObject = CreateObject("EasyAccess.biz")
            ' The update receives the record ID, the table name, a WHERE clause limiting it to
            ' that ID, and the submitter's login with quotes doubled. It also receives the same
            ' Input assignments used for insert.
            lDBID = oSaveObject.EAUpdate(financeID, "Finance", financeWhereClause, submitterLoginID, Input, Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If
        loginID = Session("LoginID")
        ' Both checks below use DBID.Text, which after an insert already holds the newly returned
        ' ID.
        financeRecordID = DBID.Text
        oBizObject = CreateObject("EasyAccess.biz")
        vExactConflict = oBizObject.CheckNotificationCriteria(financeRecordID, loginID, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBizObject = Nothing
        oBizObject = CreateObject("EasyAccess.biz")
        lDBID = oBizObject.checkSLA(financeRecordID, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        oBizObject = Nothing

        ' The button caption switches to the localized "Modify", because the record now exists.
        SaveFinance.Text = Application.Item(Session("Language") & " Modify")

        oSaveObject = Nothing

        BindData()
        ' Remove and then Add keep exactly one RecordLockChangeFinanceID value, set to the saved
        ' record's ID. The reloaded page relies on this value.
        Session.Remove("RecordLockChangeFinanceID")
        Session.Add("RecordLockChangeFinanceID", DBID.Text)
        ' Redirecting reloads the page with a fresh request rather than a post. It ends the
        ' request, so the following Exit Sub only matters if it does not. Exit Sub keeps normal
        ' flow from falling into PageError.
        Response.Redirect("ChangeFinance.aspx")
        Exit Sub
PageError:
        ' The thread abort caused by Response.Redirect is ignored here. Other errors are shown
        ' with double quotes turned into apostrophes and CR/LF turned into spaces, so the text
        ' fits inside a one-line VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
