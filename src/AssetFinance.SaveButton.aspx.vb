Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web.UI

Partial Public Class AssetFinance
    Inherits System.Web.UI.Page

    Private Sub SaveFinance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveFinance.Click
        Dim strSQL, strChangeLogSQL As String
        Dim iCount As Integer
        Dim objEA As Object
        Dim objEAFinance As Object
        Dim objData() As Object
        Dim objReturn As Object
        Dim objNotifyReturn As Object
        Dim strLoginID As String
        Dim objIndicators As Object
        Dim strCurrentTableID As String
        Dim strDateTime As String
        Dim strWhere As String
        Dim lngModuleTypeID As Long
        Dim objModuleTypeID As Object
        Dim intInstr As Integer
        Dim sMessagePassed As String

        ' Errors jump to ExpectedError only when tracing is off. Then any failure ends the handler
        ' with a message box, skipping the later steps. With tracing on, errors surface normally.
        If Session("Tracing") = "False" Then On Error GoTo ExpectedError

        ' *** Are you logged in ***
        If Session("LoggedIn") Is Nothing Then
            ' Redirect ends the response, so nothing below runs for a session that is not logged
            ' in.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' Single quotes are doubled so the login ID stays inside a quoted SQL literal.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " You do not have permission to add a Finance entry to an Asset.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' Cost Center Code is the only required selection. Every other field may be left blank and
        ' is stored as NULL.
        If Trim(CostCenterCode.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select the Cost Center Code.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        ' *** Cost Date Field Validation ***
        If Not IsDate(CostDate.Text) And Not Trim(CostDate.Text).Length = 0 And Not IsNothing(CostDate.Text) Then
            ' An empty date is allowed here and saved as NULL below. Only non-empty text that
            ' IsDate rejects stops the save.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Cost Date is not a proper date format. Please use the Calendar to select a Date.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If


        ' *** Purchase Date Field Validation ***
        If Not IsDate(PurchaseDate.Text) And Not Trim(PurchaseDate.Text).Length = 0 And Not IsNothing(PurchaseDate.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " The Purchase Date is not a proper Date format. Please use the Calendar to select a Date.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        Dim objRecordSet As New ADODB.Recordset

        ' *** Finance Fields ***
        ReDim objData(255)

        objEA = CreateObject("EasyAccess.biz")

        ' *** Purchase Order Field ***
        If Trim(PONumber.Text).Length <> 0 Then
            ' Each objData slot holds a "Column = value" fragment for the business component.
            ' Blank input becomes NULL, and quotes are doubled to keep the value inside its SQL
            ' literal.
            objData(0) = "PurchaseOrder = '" & Replace(Trim(PONumber.Text), "'", "''") & "'"
        Else
            ' *** Purchase Order Field Empty ***
            objData(0) = "PurchaseOrder = NULL"
        End If


        ' *** Purchase Date Field ***
        If Not Trim(PurchaseDate.Text).Length = 0 And IsDate(PurchaseDate.Text) Then
            Dim strDate As String

            ' *** Format Purchase Date ***
            strDate = ""
            ' The date is rebuilt as year-month-day hour:minute:second without zero padding. For
            ' example, the 5th of March at 9:07:00 gives "Y-3-5 9:7:0". This keeps the order fixed
            ' whatever culture IsDate parsed with.
            strDate = Year(PurchaseDate.Text) & "-" & Month(PurchaseDate.Text) & "-" & Day(PurchaseDate.Text) & " " & Hour(PurchaseDate.Text) & ":" & Minute(PurchaseDate.Text) & ":" & Second(PurchaseDate.Text)
            objData(1) = "PurchaseDate = '" & Trim(strDate) & "'"
        Else
            ' *** Purchase Date is empty ***
            objData(1) = "PurchaseDate = NULL"
        End If


        ' *** Project Number Field ***
        If Trim(ProjectNumber.Text).Length <> 0 Then
            objData(2) = "ProjectNumber = '" & Replace(Trim(ProjectNumber.Text), "'", "''") & "'"
        Else
            ' *** Project Number Field Empty ***
            objData(2) = "ProjectNumber = NULL"
        End If

        ' *** Invoice Number Field ***
        If Trim(InvoiceNumber.Text).Length <> 0 Then
            objData(3) = "InvoiceNumber = '" & Replace(Trim(InvoiceNumber.Text), "'", "''") & "'"
        Else
            ' *** Invoice Number Field Empty ***
            objData(3) = "InvoiceNumber = NULL"
        End If

        ' *** Cost Category Code Field ***
        If Trim(CostCategory.SelectedItem.Value).Length <> 0 Then
            objData(4) = "CostCategory = '" & Replace(Trim(CostCategory.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Cost Category Code Field Empty ***
            objData(4) = "CostCategory = NULL"
        End If

        ' *** Description Field ***
        If Trim(Description.Text).Length <> 0 Then
            objData(5) = "Description = '" & Replace(Trim(Description.Text), "'", "''") & "'"
        Else
            ' *** Description Field Empty ***
            objData(5) = "Description = NULL"
        End If

        ' *** Cost Center Code Field ***
        If Trim(CostCenterCode.SelectedItem.Value).Length <> 0 Then
            objData(6) = "CostCenterCode = '" & Replace(Trim(CostCenterCode.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Cost Center Code Field Empty ***
            objData(6) = "CostCenterCode = NULL"
        End If

        ' *** Budget Code Field ***
        If Trim(BudgetCode.SelectedItem.Value).Length <> 0 Then
            objData(7) = "BudgetCode = '" & Replace(Trim(BudgetCode.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Budget Code Field Empty ***
            objData(7) = "BudgetCode = NULL"
        End If

        ' *** Accounting Code Field ***
        If Trim(AccountingCode.SelectedItem.Value).Length <> 0 Then
            objData(8) = "AccountingCode = '" & Replace(Trim(AccountingCode.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Accounting Code Field Empty ***
            objData(8) = "AccountingCode = NULL"
        End If

        ' *** Cost Type Code Field ***
        If Trim(CostType.SelectedItem.Value).Length <> 0 Then
            objData(9) = "CostType = '" & Replace(Trim(CostType.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Cost Type Code Field Empty ***
            objData(9) = "CostType = NULL"
        End If

        ' *** Unit Price Field ***
        If Not Trim(UnitPrice.Text).Length = 0 And IsNumeric(Trim(UnitPrice.Text)) Then
            ' The value goes into the SQL unquoted. It is read as a number and written with a
            ' decimal point, so "1,250.50" is stored as 1250.50. Text that IsNumeric rejects is
            ' stored as NULL rather than reported.
            objData(10) = "UnitPrice = " & CDec(Trim(UnitPrice.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' *** Unit Price Field Empty ***
            objData(10) = "UnitPrice = NULL"
        End If

        ' *** Sales Tax Field ***
        If Not Trim(SalesTax.Text).Length = 0 And IsNumeric(Trim(SalesTax.Text)) Then
            objData(11) = "SalesTax = " & CDec(Trim(SalesTax.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' *** Sales Tax Field Empty ***
            objData(11) = "SalesTax = NULL"
        End If


        ' *** CostAmount Field ***
        If Not Trim(CostAmount.Text).Length = 0 And IsNumeric(Trim(CostAmount.Text)) Then
            objData(12) = "CostAmount = " & CDec(Trim(CostAmount.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' *** CostAmount Field Empty ***
            objData(12) = "CostAmount = NULL"
        End If

        ' *** Currency Field ***
        If Trim(Currency.Text).Length <> 0 Then
            objData(13) = "Currency = '" & Replace(Trim(Currency.Text), "'", "''") & "'"
        Else
            ' *** Currency Field Empty ***
            objData(13) = "Currency = NULL"
        End If


        ' *** Cost Date Field ***
        If Not Trim(CostDate.Text).Length = 0 And IsDate(CostDate.Text) Then
            Dim strDate As String

            ' *** Format Cost Date ***
            strDate = ""
            strDate = Year(CostDate.Text) & "-" & Month(CostDate.Text) & "-" & Day(CostDate.Text) & " " & Hour(CostDate.Text) & ":" & Minute(CostDate.Text) & ":" & Second(CostDate.Text)
            objData(14) = "CostDate = '" & Trim(strDate) & "'"
        Else
            ' *** Cost Date is empty ***
            objData(14) = "CostDate = NULL"
        End If

        ' *** Cost Center Name Field ***
        If Trim(CostCenterName.SelectedItem.Value).Length <> 0 Then
            objData(15) = "CostCenterName = '" & Replace(Trim(CostCenterName.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Cost Center Name Field Empty ***
            objData(15) = "CostCenterName = NULL"
        End If

        ' *** Cost Term Field ***
        If Trim(CostTerm.SelectedItem.Value).Length <> 0 Then
            objData(16) = "CostTerm = '" & Replace(Trim(CostTerm.SelectedItem.Value), "'", "''") & "'"
        Else
            ' *** Cost Term Field Empty ***
            objData(16) = "CostTerm = NULL"
        End If


        ' *** Module Field ***
        objData(17) = "EAModule = '" & "Asset" & "'"

        ' *** Module ID Field ***
        objData(18) = "EAModuleID = " & Session("RecordLockAssetID")

        ' *** Last Modified Date ***
        Dim strDate1 As String

        ' *** Format Last Modified Date ***
        strDate1 = ""
        ' Same unpadded layout as the other dates, taken from the server clock.
        Dim dtNow As Date = Date.Now()
        strDate1 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        objData(19) = "LastModifiedDate = '" & Trim(strDate1) & "'"


        ' *** Last Modified By ***
        If Trim(Session("LoginID")).Length <> 0 Then
            ' With an empty login ID this slot stays Nothing, like every unused slot of the 256.
            objData(20) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If


        ' An empty DBID means the record is new. Only then are CreateDate and Submitter added, in
        ' slots 21 and 22.
        If DBID.Text = "" Then
            ' *** Create Date ***
            If Not Trim(Date.Now()).Length = 0 And IsDate(Date.Now()) Then
                Dim strDate As String

                ' *** Format Create Date ***
                strDate = ""
                strDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                objData(21) = "CreateDate = '" & Trim(strDate) & "'"
            Else
                ' *** Create Date is empty ***
                objData(21) = "CreateDate = NULL"
            End If


            ' *** Submitter ***
            If Trim(Session("LoginID")).Length <> 0 Then
                objData(22) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If


            objEAFinance = CreateObject("EasyAccess.biz")

            ' *** Create Asset Finance Entry ***
            objReturn = objEAFinance.EASave("Finance", "FinanceID", objData, Session("LoginType"), Session("LoginID"), Session.SessionID)

            ' The new record's ID is kept in DBID. A later save of this page then takes the update
            ' branch, and the workflow checks below use it.
            DBID.Text = objReturn
        Else
            ' *** Modify Existing Record ***
            lngModuleTypeID = CLng(DBID.Text)
            ' The invariant culture keeps group separators out of the ID. For example, 1234 gives
            ' "FinanceID = 1234".
            strCurrentTableID = "FinanceID" & " = " & lngModuleTypeID.ToString(System.Globalization.CultureInfo.InvariantCulture)

            strLoginID = Replace(Trim(Session("LoginID")), "'", "''")


            objEAFinance = CreateObject("EasyAccess.biz")

            objReturn = objEAFinance.EAUpdate(lngModuleTypeID, "Finance", strCurrentTableID, strLoginID, objData, Session("LoginType"), Session("LoginID"), Session.SessionID)

        End If

        ' ********** Workflow Check *****************
        strLoginID = Session("LoginID")
        ' After either branch, DBID holds the ID of the saved Finance record. The notification and
        ' SLA checks run against it.
        objModuleTypeID = DBID.Text

        objEA = CreateObject("EasyAccess.biz")
        ' This runs after the create or update, so the record and its ID already exist.
        objNotifyReturn = objEA.CheckNotificationCriteria(objModuleTypeID, strLoginID, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEA = Nothing
        ' ********** End of Workflow Check *************

        objEA = CreateObject("EasyAccess.biz")
        ' ********** Workflow SLA Check *****************
        objReturn = objEA.checkSLA(objModuleTypeID, "Finance", Session("LoginType"), Session("LoginID"), Session.SessionID)
        objEA = Nothing


        ' The record now exists, so the button is relabelled for modifying it.
        SaveFinance.Text = Application(Session("Language") & " Modify")

        ' *** Housekeeping ***
        objEAFinance = Nothing

        BindData()

        ' Any previous lock value is dropped before the ID of the record just saved is stored
        ' under the same key.
        Session.Remove("RecordLockAssetFinanceID")

        Session.Add("RecordLockAssetFinanceID", DBID.Text)

        ' Redirecting after the save means a browser refresh reloads the page instead of posting
        ' the save again.
        Response.Redirect("AssetFinance.aspx")

' Target of On Error when tracing is off. It shows the error text and ends the handler.
ExpectedError:
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"

    End Sub

End Class
