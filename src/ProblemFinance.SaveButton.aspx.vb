Imports System.Data.SqlClient
Partial Class ProblemFinance
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Validates the form, writes the cost entry to the Finance table as an insert or an update,
    ''' runs the notification and SLA checks, then reloads the page so Page_Load shows the saved
    ''' entry in modify mode.
    ''' </summary>
    Private Sub SaveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveFinance.Click
        If Session("Tracing") = "False" Then
            ' Errors are trapped only when tracing is off; a trapped error skips the rest of the
            ' save and goes to the message at L0.
            On Error GoTo L0
        Else

        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim elem As String
        Dim EAClass As Object
        Dim EAObject As Object
        Dim Changes As Object
        Dim LoginName As String

        ' Single quotes in the login are doubled before the permission lookup, and a refusal ends
        ' the save before anything is written.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Incident") = False Then

            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " You do not have permission to create a Problem.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If


        ' A blank date is accepted and later stored as NULL; only non-blank text that IsDate
        ' rejects stops the save.
        If IsDate(CostDate.Text) = False And Trim(CostDate.Text).Length <> 0 And IsNothing(CostDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Cost Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If IsDate(PurchaseDate.Text) = False And Trim(PurchaseDate.Text).Length <> 0 And IsNothing(PurchaseDate.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Purchase Date is not a correct Date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A cost center code is required: both a missing selection and the blank first item added
        ' by Page_Load are refused.
        If IsNothing(CostCenterCode.SelectedItem) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Cost Center Code.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            If Trim(CostCenterCode.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Cost Center Code.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        Dim rsFinance As New ADODB.Recordset

        ' Each slot holds one "Column = value" assignment for the business object. Slots 0 to 16
        ' map the form fields in a fixed order; 17 to 22 hold module, audit and creation values.
        ' Slots left unset stay Nothing.
        Dim Elements(0 To 255) As Object
        EAClass = CreateObject("EasyAccess.biz")
        ' Each text field follows the same rule: trimmed text with single quotes doubled inside
        ' quotes, or NULL when the field is empty.
        If Trim(PONumber.Text).Length <> 0 Then
            Elements(0) = "PurchaseOrder = '" & Replace(Trim(PONumber.Text), "'", "''") & "'"
        Else
            Elements(0) = "PurchaseOrder = NULL"
        End If

        If Trim(PurchaseDate.Text).Length <> 0 And IsDate(PurchaseDate.Text) = True Then
            Dim s As String
            s = ""
            ' The date is rebuilt as year-month-day hour:minute:second from its parts, so the
            ' stored text does not depend on the user's display format. The parts are not
            ' zero-padded.
            s = Year(PurchaseDate.Text) & "-" & Month(PurchaseDate.Text) & "-" & Day(PurchaseDate.Text) & " " & Hour(PurchaseDate.Text) & ":" & Minute(PurchaseDate.Text) & ":" & Second(PurchaseDate.Text)
            Elements(1) = "PurchaseDate = '" & Trim(s) & "'"
        Else
            Elements(1) = "PurchaseDate = NULL"
        End If

        If Trim(ProjectNumber.Text).Length <> 0 Then
            Elements(2) = "ProjectNumber = '" & Replace(Trim(ProjectNumber.Text), "'", "''") & "'"
        Else
            Elements(2) = "ProjectNumber = NULL"
        End If

        If Trim(InvoiceNumber.Text).Length <> 0 Then
            Elements(3) = "InvoiceNumber = '" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "'"
        Else
            Elements(3) = "InvoiceNumber = NULL"
        End If

        ' The dropdowns filled in Page_Load always contain at least the blank item, so
        ' SelectedItem is expected to exist and a blank choice is stored as NULL.
        If Trim(CostCategory.SelectedItem.Value).Length <> 0 Then
            Elements(4) = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(4) = "CostCategory = NULL"
        End If

        If Trim(Description.Text).Length <> 0 Then
            Elements(5) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        Else
            Elements(5) = "Description = NULL"
        End If

        If Trim(CostCenterCode.SelectedItem.Value).Length <> 0 Then
            Elements(6) = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(6) = "CostCenterCode = NULL"
        End If

        If Trim(BudgetCode.SelectedItem.Value).Length <> 0 Then
            Elements(7) = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(7) = "BudgetCode = NULL"
        End If

        If Trim(AccountingCode.SelectedItem.Value).Length <> 0 Then
            Elements(8) = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(8) = "AccountingCode = NULL"
        End If

        If Trim(CostType.SelectedItem.Value).Length <> 0 Then
            Elements(9) = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(9) = "CostType = NULL"
        End If

        ' The text is parsed in the current culture, which Page_Load may have set from the session
        ' locale, and written with the invariant culture. For example, "12,50" under a
        ' comma-decimal culture becomes "12.50" in the SQL. Text that is not numeric is stored as
        ' NULL without a warning.
        If Trim(UnitPrice.Text).Length <> 0 And IsNumeric(Trim(UnitPrice.Text)) Then
            Elements(10) = "UnitPrice = " & CDec(Trim(UnitPrice.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Elements(10) = "UnitPrice = NULL"
        End If

        If Trim(SalesTax.Text).Length <> 0 And IsNumeric(Trim(SalesTax.Text)) Then
            Elements(11) = "SalesTax = " & CDec(Trim(SalesTax.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Elements(11) = "SalesTax = NULL"
        End If

        If Trim(CostAmount.Text).Length <> 0 And IsNumeric(Trim(CostAmount.Text)) Then
            Elements(12) = "CostAmount = " & CDec(Trim(CostAmount.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Elements(12) = "CostAmount = NULL"
        End If

        If Trim(Currency.Text).Length <> 0 Then
            Elements(13) = "Currency = '" & Replace(Trim(Currency.Text), "'", "''") & "'"
        Else
            Elements(13) = "Currency = NULL"
        End If

        If Trim(CostDate.Text).Length <> 0 And IsDate(CostDate.Text) = True Then
            Dim s As String
            s = ""

            s = Year(CostDate.Text) & "-" & Month(CostDate.Text) & "-" & Day(CostDate.Text) & " " & Hour(CostDate.Text) & ":" & Minute(CostDate.Text) & ":" & Second(CostDate.Text)

            Elements(14) = "CostDate = '" & Trim(s) & "'"
        Else
            Elements(14) = "CostDate = NULL"
        End If

        If Trim(CostCenterName.SelectedItem.Value).Length <> 0 Then
            Elements(15) = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(15) = "CostCenterName = NULL"
        End If

        If Trim(CostTerm.SelectedItem.Value).Length <> 0 Then
            Elements(16) = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
        Else
            Elements(16) = "CostTerm = NULL"
        End If

        'LastModified
        Elements(17) = "EAModule = 'Problem'"
        ' The problem ID is placed unquoted, so the locked problem ID in the session must be
        ' numeric.
        Elements(18) = "EAModuleID = " & Session("RecordLockProblemID")

        Dim s2 As String
        s2 = ""
        ' Now is read once, so LastModifiedDate and, for a new entry, CreateDate get identical
        ' timestamps.
        Dim dtNow As Date = Now
        s2 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        Elements(19) = "LastModifiedDate = '" & Trim(s2) & "'"
        ' When the login is blank, slot 20 stays Nothing and no LastModifiedBy value is set.
        If Trim(Session("LoginID")).Length <> 0 Then
            Elements(20) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If


        ' An empty DBID means no entry has been saved yet, so a new row is inserted. Otherwise the
        ' row with that FinanceID is updated.
        If DBID.Text = "" Then

            If Trim(Now).Length <> 0 And IsDate(Now) = True Then
                Dim s3 As String
                s3 = ""
                s3 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                ' CreateDate and Submitter are set only on insert, so later modifications keep the
                ' original creation values.
                Elements(21) = "CreateDate = '" & Trim(s3) & "'"

            Else
                Elements(21) = "CreateDate = NULL"
            End If

            If Trim(Session("LoginID")).Length <> 0 Then
                Elements(22) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If


            EAClass = CreateObject("EasyAccess.biz")
            ' EASave returns the new FinanceID. Storing it in DBID turns any later save of this
            ' form into an update.
            Changes = EAClass.EASave("Finance", "FinanceID", Elements, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = Changes


        Else
            Dim IDString As String
            ' CLng raises an error for non-numeric DBID text, which sends control to the error
            ' handler before any update is made.
            IDString = "FinanceID = " & CLng(DBID.Text)
            LoginName = Replace(Trim(Session("LoginID")), "'", "''")
            Dim financeID As Long
            financeID = DBID.Text
            EAClass = CreateObject("EasyAccess.biz")
            Changes = EAClass.EAUpdate(financeID, "Finance", IDString, LoginName, Elements, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        elem = Session("LoginID")
        Dim DoNotiFlag As Object
        Dim OID As Object
        OID = DBID.Text
        EAClass = CreateObject("EasyAccess.biz")
        ' The notification check runs for both inserts and updates, using the FinanceID now held
        ' in DBID.
        DoNotiFlag = EAClass.CheckNotificationCriteria(OID, elem, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        EAClass = Nothing
        EAClass = CreateObject("EasyAccess.biz")
        ' The SLA check runs only when the notification check returns exactly 1.
        If DoNotiFlag = 1 Then
            Changes = EAClass.checkSLA(OID, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If
        EAClass = Nothing

        SaveFinance.Text = Application.Item(Session("Language") & " Modify")

        EAClass = Nothing

        BindData()

        'Release ReadLock
        Session.Remove("RecordLockProblemFinanceID")
        ' The saved ID becomes the locked finance ID, so Page_Load reloads this entry from the
        ' database on the redirect and labels the button as modify.
        Session.Add("RecordLockProblemFinanceID", DBID.Text)

        ' Redirect ends the request with a ThreadAbortException; the handler below ignores that
        ' exception so a successful save shows no error.
        Response.Redirect("ProblemFinance.aspx") 'Redirect to ProblemFinance.aspx

' Only real errors reach ShowMessage, and only when tracing is off.
L0:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

End Class
