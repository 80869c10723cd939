Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Configuration.ConfigurationSettings
Imports Microsoft.Reporting.WebForms
Imports System.Data.OleDb


Partial Class SoftwareFinance
    Inherits System.Web.UI.Page







    ''' <summary>
    ''' Validates the form, builds one "Column = value" SQL fragment per field and inserts or
    ''' updates a Finance row through the EasyAccess.biz component. An empty DBID means insert;
    ''' otherwise DBID is the key to update. After saving it runs the notification and SLA checks,
    ''' stores the record ID in session and reloads the page.
    ''' </summary>
    Private Sub SaveFinance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveFinance.Click
        ' Only when Tracing is the string "False" do runtime errors jump to Err_Handler and show a
        ' generic message. Any other value, including no value, lets the error surface.
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Handler
        End If
        If Session("LoggedIn") Is Nothing = True Then
            ' Redirect ends the response, so nothing below runs for a user whose session has no
            ' LoggedIn value.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Author As String
        Dim GetNotification As Object
        Dim ID As Object
        Dim Subject As Object
        Dim FieldsAndData() As Object
        Dim BEA As Object
        Dim BVC As Object
        Dim GetRecord As ADODB.Recordset

        '***CHECK USER PERMISSIONS***
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") Then
            ' The whole English sentence, prefixed with the language and a space, is the
            ' application-state key, so the message box shows the localized text. A missing key
            ' gives Nothing, which concatenates as an empty message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to create a Software Finance entry.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        'Check that the required fields are not blank

        '**CHECK COST DATE IS DATE***
        If Not IsDate(CostDate.Text) And Not Trim(CostDate.Text).Length = 0 And Not IsNothing(CostDate.Text) Then
            ' An empty date is allowed and later stored as NULL. Only non-empty text that IsDate
            ' rejects stops the save.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Cost Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        '**CHECK PURCHASE DATE IS DATE***
        If Not IsDate(PurchaseDate.Text) And Not Trim(PurchaseDate.Text).Length = 0 And Not IsNothing(PurchaseDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Purchase Date is not a proper date format. Please select using the Calendar.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Cost Center Code is the one required list. Both a missing selection and an item with
        ' empty text stop the save.
        If IsNothing(CostCenterCode.SelectedItem) OrElse CostCenterCode.SelectedItem.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Cost Center Code.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        GetRecord = New ADODB.Recordset
        ' ReDim gives 256 slots, indexes 0 to 255. This method fills slots 0 to 22 at most, and
        ' the rest stay Nothing.
        ReDim FieldsAndData(255)   'Set this to the number of fields to be entered - 1
        '***************************************************************************************
        'Modify this section to add fields. Build the FieldsAndData array as follows:
        '   .NewField = NAME OF DATABASE FIELD AS STRING
        '   .NewValue = VALUE OF DATABASE FIELD
        '***************************************************************************************
        'Note: Required Fields (those that are NOT NULL in the database)
        'must have a value supplied. Other fields (those that allow nulls)
        'can have an empty string added if the value is null.
        '***************************************************************************************

        BEA = CreateObject("EasyAccess.biz")

        ' Each text value is trimmed, has its single quotes doubled and is wrapped in quotes.
        ' Blank input becomes an explicit NULL, so an update also clears a field the user emptied.
        If Trim(PONumber.Text).Length <> 0 Then
            FieldsAndData(0) = "PurchaseOrder = '" & Replace(Trim(PONumber.Text), "'", "''") & "'"
        Else
            FieldsAndData(0) = "PurchaseOrder = NULL"
        End If


        Dim PODate As String
        If Trim(PurchaseDate.Text).Length <> 0 And IsDate(PurchaseDate.Text) Then

            PODate = ""
            ' Builds year-month-day hour:minute:second with no zero padding, so a value in month
            ' 3, day 7 at 9:05 AM gives "-3-7 9:5:0" after the year. Each part is parsed again
            ' from the text with the server culture.
            PODate = Year(PurchaseDate.Text) & "-" & Month(PurchaseDate.Text) & "-" & Day(PurchaseDate.Text) & " " & Hour(PurchaseDate.Text) & ":" & Minute(PurchaseDate.Text) & ":" & Second(PurchaseDate.Text)
            FieldsAndData(1) = "PurchaseDate = '" & Trim(PODate) & "'"
        Else
            FieldsAndData(1) = "PurchaseDate = NULL"
        End If
        If Trim(ProjectNumber.Text).Length <> 0 Then
            FieldsAndData(2) = "ProjectNumber = '" & Replace(Trim(ProjectNumber.Text), "'", "''") & "'"
        Else
            FieldsAndData(2) = "ProjectNumber = NULL"
        End If
        If Trim(InvoiceNumber.Text).Length <> 0 Then
            FieldsAndData(3) = "InvoiceNumber = '" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "'"
        Else
            FieldsAndData(3) = "InvoiceNumber = NULL"
        End If
        ' Unlike CostCenterCode, this list and the ones after it are read through SelectedItem
        ' without a prior check for a selection.
        If Trim(CostCategory.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(4) = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(4) = "CostCategory = NULL"
        End If
        If Trim(Description.Text).Length <> 0 Then
            FieldsAndData(5) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        Else
            FieldsAndData(5) = "Description = NULL"
        End If
        If Trim(CostCenterCode.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(6) = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(6) = "CostCenterCode = NULL"
        End If
        If Trim(BudgetCode.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(7) = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(7) = "BudgetCode = NULL"
        End If
        If Trim(AccountingCode.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(8) = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(8) = "AccountingCode = NULL"
        End If
        If Trim(CostType.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(9) = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(9) = "CostType = NULL"
        End If
        ' Non-numeric text is silently stored as NULL rather than rejected. The value is unquoted
        ' and formatted with the invariant culture, so input "1,5" that CDec reads as 1.5 under a
        ' comma-decimal culture is written as 1.5.
        If Not Trim(UnitPrice.Text).Length = 0 And IsNumeric(Trim(UnitPrice.Text)) Then
            FieldsAndData(10) = "UnitPrice = " & CDec(Trim(UnitPrice.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            FieldsAndData(10) = "UnitPrice = NULL"
        End If
        If Not Trim(SalesTax.Text).Length = 0 And IsNumeric(Trim(SalesTax.Text)) Then
            FieldsAndData(11) = "SalesTax = " & CDec(Trim(SalesTax.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            FieldsAndData(11) = "SalesTax = NULL"
        End If
        If Not Trim(CostAmount.Text).Length = 0 And IsNumeric(Trim(CostAmount.Text)) Then
            FieldsAndData(12) = "CostAmount = " & CDec(Trim(CostAmount.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            FieldsAndData(12) = "CostAmount = NULL"
        End If
        If Trim(Currency.Text).Length <> 0 Then
            FieldsAndData(13) = "Currency = '" & Replace(Trim(Currency.Text), "'", "''") & "'"
        Else
            FieldsAndData(13) = "Currency = NULL"
        End If

        Dim DueDate As String
        If Trim(CostDate.Text).Length <> 0 And IsDate(CostDate.Text) Then

            DueDate = ""
            DueDate = Year(CostDate.Text) & "-" & Month(CostDate.Text) & "-" & Day(CostDate.Text) & " " & Hour(CostDate.Text) & ":" & Minute(CostDate.Text) & ":" & Second(CostDate.Text)
            FieldsAndData(14) = "CostDate = '" & Trim(DueDate) & "'"
        Else
            FieldsAndData(14) = "CostDate = NULL"
        End If

        If Trim(CostCenterName.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(15) = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(15) = "CostCenterName = NULL"
        End If
        If Trim(CostTerm.SelectedItem.Value).Length <> 0 Then
            FieldsAndData(16) = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
        Else
            FieldsAndData(16) = "CostTerm = NULL"
        End If
        ' These two fields tie the finance row to its parent software record. The ID comes
        ' unquoted from session, exactly as stored there.
        FieldsAndData(17) = "EAModule = 'Software'"

        FieldsAndData(18) = "EAModuleID = " & Session("RecordLockSoftwareID")

        Dim UpdateTime As String
        UpdateTime = ""
        ' Now is captured once so that LastModifiedDate and, on insert, CreateDate hold the same
        ' instant.
        Dim dtNow As Date = Now
        UpdateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        FieldsAndData(19) = "LastModifiedDate = '" & Trim(UpdateTime) & "'"

        ' With an empty LoginID, slot 20 stays Nothing instead of getting a value.
        If Trim(Session("LoginID")).Length <> 0 Then
            FieldsAndData(20) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If


        '***************************************************************************************
        'End section
        '***************************************************************************************

        '***ADD THE RECORD
        If DBID.Text = "" Then
            'Add the new record
            '**CREATE NEW DAte FIELD ENTRY**
            'Note: If date is used in NOT NULL field, use the else exit, otherwise, insert null
            If Trim(Now).Length <> 0 And IsDate(Now) Then

                UpdateTime = ""
                ' Reuses dtNow, so a new record's CreateDate equals its LastModifiedDate.
                UpdateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                FieldsAndData(21) = "CreateDate = '" & Trim(UpdateTime) & "'"
            Else
                FieldsAndData(21) = "CreateDate = NULL"
            End If

            ' Submitter is set only on insert, so updates keep the original creator.
            If Trim(Session("LoginID")).Length <> 0 Then
                FieldsAndData(22) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If



            BVC = CreateObject("EasyAccess.biz")
            ' EASave returns the new FinanceID. Writing it to DBID makes the next save an update
            ' and gives the notification checks below the new key.
            ID = BVC.EASave("Finance", "FinanceID", FieldsAndData, Session("LoginType"), Session("LoginID"), Session.SessionID)
            DBID.Text = ID
        Else
            '***UPDATE THE RECORD
            '***GET DBID AND MODIFIEDBY INFORMATION
            Dim ConstraintField As String
            Dim ModifiedBy As String
            Dim FinanceDBID As Long
            ' CLng raises an error for non-numeric DBID text. With tracing off, that error reaches
            ' Err_Handler before any update runs.
            ConstraintField = "FinanceID = " & CLng(DBID.Text)
            ModifiedBy = Replace(Trim(Session("LoginID")), "'", "''")
            FinanceDBID = CLng(DBID.Text)

            '***PERFORM UPDATE
            BVC = CreateObject("EasyAccess.biz")
            ' The result lands in ID, which checkSLA overwrites below.
            ID = BVC.EAUpdate(FinanceDBID, "Finance", ConstraintField, ModifiedBy, FieldsAndData, Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        '***CHECK NOTIFICATION CRIETERIA***
        Author = Session("LoginID")
        ' After an insert, DBID already holds the new ID, so both checks below receive the saved
        ' record's key on both paths.
        Subject = DBID.Text
        BEA = CreateObject("EasyAccess.biz")
        GetNotification = BEA.CheckNotificationCriteria(Subject, Author, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        BEA = Nothing
        BEA = CreateObject("EasyAccess.biz")
        ID = BEA.checkSLA(Subject, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        BEA = Nothing

        'Change the Save button text to Modify
        SaveFinance.Text = Application(Session("Language") & " Modify")
        BVC = Nothing


        BindData()


        'Session Variables
        Session.Remove("RecordLockSoftwareFinanceID")
        ' Clear_Info removes this same key, so it holds the ID only while a record is loaded.
        Session.Add("RecordLockSoftwareFinanceID", DBID.Text)

        ' Redirect reloads the page with a fresh GET. It ends the response by raising
        ' ThreadAbortException, which Err_Handler filters out.
        Response.Redirect("SoftwareFinance.aspx")
        ' Keeps the normal path from falling into the handler.
        Exit Sub

Err_Handler:
        ' Every error except the abort raised by Response.Redirect shows the generic failure box.
        ' Error details are not shown.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""The Software Finance entry could not be saved."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub


End Class
