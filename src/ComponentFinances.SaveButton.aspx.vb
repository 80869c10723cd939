Imports ADODB

Partial Public Class ComponentFinances
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The checks run in this order: session, permission, cost center code, then the two date
    ''' formats. Each failed check writes a client-side VBScript message box into ErrorMessage and
    ''' exits. After that the handler builds "Column = value" strings, then inserts or updates the
    ''' record, runs the notification and SLA checks, and redirects back to the page.
    ''' </summary>
    Private Sub SaveFinance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveFinance.Click

        If Session("Tracing") = "False" Then On Error GoTo TracingHandler
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Create As Boolean
        ' Saving requires the Create permission on the Asset module, for updates as well as
        ' inserts.
        Create = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset")
        If Not Create Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create a Component.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The blank first entry added in Page_Load has empty text, so choosing it fails this
        ' check.
        If Trim(CostCenterCode.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select the Cost Center Code.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A date field passes when it is empty or when IsDate accepts it. For example, "abc" is
        ' rejected, while an empty box is later saved as NULL.
        If Not IsDate(CostDate.Text) And Not Trim(CostDate.Text).Length = 0 And Not IsNothing(CostDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Cost Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Not IsDate(PurchaseDate.Text) And Not Trim(PurchaseDate.Text).Length = 0 And Not IsNothing(PurchaseDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Purchase Date is not a proper Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        Dim rsTemp As New Recordset
        ' Slots 0 to 22 are used. Slots 20 and 22 stay Nothing when LoginID is blank, and the
        ' remaining slots are never filled.
        Dim FinanceValues(255) As Object

        Dim txtSQL As String
        Dim Effort As Long
        Dim Result As Object

        Dim objBiz As Object
        Dim bizObject As Object
        objBiz = CreateObject("EasyAccess.biz")

        ''PurchaseOrder-Text(100)
        If Not Trim(PONumber.Text).Length = 0 Then
            ' Text values are trimmed, single quotes are doubled, and the result is quoted. A
            ' blank field becomes the SQL literal NULL.
            FinanceValues(0) = "PurchaseOrder = '" & Replace(Trim(PONumber.Text), "'", "''") & "'"
        Else
            FinanceValues(0) = "PurchaseOrder = " & "NULL"
        End If

        ''PurchaseDate-DateTime
        If Not Trim(PurchaseDate.Text).Length = 0 And IsDate(PurchaseDate.Text) Then
            Dim DateString As String
            DateString = ""
            ' CDate parses under the current culture, and the parts are then written as
            ' year-month-day hour:minute:second with no zero padding. For example, day 7 of month
            ' 3 at 09:05:00 becomes "Y-3-7 9:5:0", where Y is the year.
            DateString = CStr(Year(CDate(PurchaseDate.Text))) & "-" & CStr(Month(CDate(PurchaseDate.Text))) & "-" & CStr(Day(CDate(PurchaseDate.Text))) & " " & CStr(Hour(CDate(PurchaseDate.Text))) & ":" & CStr(Minute(CDate(PurchaseDate.Text))) & ":" & CStr(Second(CDate(PurchaseDate.Text)))
            FinanceValues(1) = "PurchaseDate = '" & Trim(DateString) & "'"
        Else
            FinanceValues(1) = "PurchaseDate = " & "NULL"
        End If

        ''ProjectNumber-Text(100)
        If Not Trim(ProjectNumber.Text).Length = 0 Then
            FinanceValues(2) = "ProjectNumber = '" & Replace(Trim(ProjectNumber.Text), "'", "''") & "'"
        Else
            FinanceValues(2) = "ProjectNumber = " & "NULL"
        End If

        ''InvoiceNumber-Text(100)
        If Not Trim(InvoiceNumber.Text).Length = 0 Then
            FinanceValues(3) = "InvoiceNumber = '" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "'"
        Else
            FinanceValues(3) = "InvoiceNumber = " & "NULL"
        End If

        ''CostCategory-Text(100)
        If Not Trim(CostCategory.SelectedItem.Value).Length = 0 Then
            ' Dropdowns contribute their selected value, so the blank first entry is saved as
            ' NULL.
            FinanceValues(4) = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(4) = "CostCategory = " & "NULL"
        End If

        ''Description-Text(100)
        If Not Trim(Description.Text).Length = 0 Then
            FinanceValues(5) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        Else
            FinanceValues(5) = "Description = " & "NULL"
        End If

        ''CostCenterCode-Text(100)
        If Not Trim(CostCenterCode.SelectedItem.Value).Length = 0 Then
            FinanceValues(6) = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(6) = "CostCenterCode = " & "NULL"
        End If

        ''BudgetCode-Text(100)
        If Not Trim(BudgetCode.SelectedItem.Value).Length = 0 Then
            FinanceValues(7) = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(7) = "BudgetCode = " & "NULL"
        End If

        ''AccountingCode-Text(100)
        If Not Trim(AccountingCode.SelectedItem.Value).Length = 0 Then
            FinanceValues(8) = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(8) = "AccountingCode = " & "NULL"
        End If

        ''CostType-Text(100)
        If Not Trim(CostType.SelectedItem.Value).Length = 0 Then
            FinanceValues(9) = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(9) = "CostType = " & "NULL"
        End If

        ''UnitPrice-Numeric
        If Not Trim(UnitPrice.Text).Length = 0 And IsNumeric(Trim(UnitPrice.Text)) Then
            ' Formatting with the invariant culture always writes a period as the decimal
            ' separator. For example, "12,5" read under a comma-decimal culture becomes 12.5. Text
            ' that IsNumeric rejects is saved as NULL without a message.
            FinanceValues(10) = "UnitPrice = " & CDec(Trim(UnitPrice.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            FinanceValues(10) = "UnitPrice = " & "NULL"
        End If

        ''SalesTax-Numeric
        If Not Trim(SalesTax.Text).Length = 0 And IsNumeric(Trim(SalesTax.Text)) Then
            FinanceValues(11) = "SalesTax = " & CDec(Trim(SalesTax.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            FinanceValues(11) = "SalesTax = " & "NULL"
        End If

        ''CostAmount-Numeric
        If Not Trim(CostAmount.Text).Length = 0 And IsNumeric(Trim(CostAmount.Text)) Then
            FinanceValues(12) = "CostAmount = " & CDec(Trim(CostAmount.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            FinanceValues(12) = "CostAmount = " & "NULL"
        End If

        ''Currency-Text(100)
        If Not Trim(Currency.Text).Length = 0 Then
            FinanceValues(13) = "Currency = '" & Replace(Trim(Currency.Text), "'", "''") & "'"
        Else
            FinanceValues(13) = "Currency = " & "NULL"
        End If

        ''CostDate-DateTime
        If Not Trim(CostDate.Text).Length = 0 And IsDate(CostDate.Text) Then
            Dim DateString As String
            DateString = ""
            DateString = CStr(Year(CDate(CostDate.Text))) & "-" & CStr(Month(CDate(CostDate.Text))) & "-" & CStr(Day(CDate(CostDate.Text))) & " " & CStr(Hour(CDate(CostDate.Text))) & ":" & CStr(Minute(CDate(CostDate.Text))) & ":" & CStr(Second(CDate(CostDate.Text)))
            FinanceValues(14) = "CostDate = '" & Trim(DateString) & "'"
        Else
            FinanceValues(14) = "CostDate = " & "NULL"
        End If

        ''CostCenterName-Text(100)
        If Not Trim(CostCenterName.SelectedItem.Value).Length = 0 Then
            FinanceValues(15) = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(15) = "CostCenterName = " & "NULL"
        End If


        ''CostTerm-Text(255)
        If Not Trim(CostTerm.SelectedItem.Value).Length = 0 Then
            FinanceValues(16) = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
        Else
            FinanceValues(16) = "CostTerm = " & "NULL"
        End If


        ' Every record saved here is tied to the component by name and by the unquoted session
        ' component ID.
        FinanceValues(17) = "EAModule = " & "'Component'"
        FinanceValues(18) = "EAModuleID = " & Session("RecordLockComponentID")

        Dim dd1 As String

        dd1 = ""
        ' The clock is read once, so LastModifiedDate and CreateDate receive the same timestamp on
        ' an insert.
        Dim dtNow As Date = Date.Now
        dd1 = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
        FinanceValues(19) = "LastModifiedDate = '" & Trim(dd1) & "'"
        If Not Trim(Session("LoginID")).Length = 0 Then
            FinanceValues(20) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        ' An empty DBID means a new record, which is inserted with EASave. Otherwise the record
        ' whose ID is in DBID is updated.
        If DBID.Text = "" Then 'This is to ensure multiple records are not entered when the modify button is cliced multiple times

            ''CreateDate-DateTime
            If Not Trim(Date.Now).Length = 0 And IsDate(Date.Now) Then
                Dim DateString As String
                DateString = ""
                DateString = CStr(Year(dtNow)) & "-" & CStr(Month(dtNow)) & "-" & CStr(Day(dtNow)) & " " & CStr(Hour(dtNow)) & ":" & CStr(Minute(dtNow)) & ":" & CStr(Second(dtNow))
                FinanceValues(21) = "CreateDate = '" & Trim(DateString) & "'"
            Else
                FinanceValues(21) = "CreateDate = " & "NULL"
            End If

            If Not Trim(Session("LoginID")).Length = 0 Then
                FinanceValues(22) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If
            bizObject = CreateObject("EasyAccess.biz")
            ' The value returned by EASave goes into DBID. The notification and SLA checks below
            ' use it, and it is stored in the session.
            Result = bizObject.EASave("Finance", "FinanceID", FinanceValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = Result

        Else
            ' CLng raises an error if DBID does not hold a whole number. The same ID is used both
            ' in the filter and as the first argument to EAUpdate.
            txtSQL = "FinanceID = " & CLng(DBID.Text)
            Dim dd2 As String
            dd2 = Replace(Trim(Session("LoginID")), "'", "''")
            Effort = CLng(DBID.Text)
            bizObject = CreateObject("EasyAccess.biz")
            Result = bizObject.EAUpdate(Effort, "Finance", txtSQL, dd2, FinanceValues, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        'START CHECK IF THE SUPERVISOR IS IN THE CONTACTS AND SEND AN EMAIL IF REQUIRED
        Dim EARecordID As Object
        Dim loginid As String
        Dim returnmessage As Object

        loginid = Session("LoginID")
        ' After an insert or an update, this holds the ID of the record just saved.
        EARecordID = DBID.Text

        objBiz = CreateObject("EasyAccess.biz")
        ' The notification check and the SLA check both run after every save, whether it was an
        ' insert or an update.
        returnmessage = objBiz.CheckNotificationCriteria(EARecordID, loginid, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        'END CHECK IF THE SUPERVISOR IS IN THE CONTACTS AND SEND AN EMAIL IF REQUIRED

        'START CHECK IF THE FINANCE RECORD IS PAST THE SLA
        objBiz = CreateObject("EasyAccess.biz")
        Result = objBiz.checkSLA(EARecordID, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBiz = Nothing
        'END CHECK IF THE FINANCE RECORD IS PAST THE SLA

        SaveFinance.Text = Application.Item(Session("Language") & " Modify")
        bizObject = Nothing

        BindData()

        ' Storing the saved ID makes the redirected request open this record for editing through
        ' the record lookup in Page_Load.
        Session.Remove("RecordLockComponentFinanceID")
        Session.Add("RecordLockComponentFinanceID", DBID.Text)

        ' Redirecting to the page itself causes a fresh non-postback load, which refills the
        ' dropdowns and the form from the database.
        Response.Redirect("ComponentFinances.aspx")
        Exit Sub
TracingHandler:
        ' ThreadAbortException is ignored because Response.Redirect raises it on a normal exit. In
        ' the message, double quotes become apostrophes and line breaks become spaces, so the
        ' VBScript string literal stays on one line and stays intact.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Err.Description, """", "'"), vbCrLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

End Class
