' Builds the asset finance page on each request. It first turns away contact logins and expired
' sessions, applies the user's locale and translation, and remembers the referring page. It then
' fills each lookup dropdown once from the business object. On first load it copies the finance
' row named by the session's record lock into the form, which needs those lists already filled so
' stored values can be matched. Next it binds the grid using search criteria and a page index kept
' in session. Last, it labels each related-record tab with a count for the locked asset.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Crystaldecisions.CrystalReports.Engine
Imports Crystaldecisions.Shared
Imports System.Data.OleDb
Imports System.Data
Imports System.Math
Imports System.Web.Mail
Imports ADODB
Imports System.Drawing

Partial Public Class AssetFinance
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
'Put user code to initialize the page here
If Session("Tracing") = "False" Then
    ' Only when the session's Tracing flag equals "False" does a runtime error jump to the
    ' ErrorHandler label at the end. That skips every later step of the load. With any other
    ' value, errors are not caught here.
    On Error GoTo ErrorHandler
End If

' Contact logins are sent to their console page before any asset data is read.
If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then Response.Redirect(Session("ConsolePage"))

ErrorMessage.Text = ""


' A stored non-zero LCID is applied to the session so dates and amounts shown in the fields follow
' the user's locale. A missing value or 0 leaves the current locale in place.
If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
    Me.Session.LCID = Session("LCID")
End If
' Translation runs only on the first request, and only when the session language is not English.
If Session("Language") <> "English" And Not Me.Page.IsPostBack Then Translate()

' A missing LoggedIn value is treated as an expired session, and the redirect tells the login page
' so through its query string.
If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
' InStr returns 0 when the text is not found, so the test is true only for a referrer other than
' this page. A reload or a link back to this page therefore keeps the earlier LastPage. Remove
' followed by Add replaces any earlier value.
If Not Page.IsPostBack And Request.UrlReferrer IsNot Nothing AndAlso InStr(Request.UrlReferrer.ToString, "AssetFinance.aspx") < 1 Then
    Session.Remove("LastPage")
    Session.Add("LastPage", Request.UrlReferrer.ToString)
End If

' Holds the ID of the asset locked for editing, or an empty string when none is set. It is
' compared with AssetID before restoring form data.
Dim RecordLockAsset As String

If Not IsNothing(Session("CurrentAsset")) Then
    ' Label text comes from the Application-level table, keyed by the language name, a space and
    ' the phrase. For example, "English" gives the key "English Finances for Asset".
    AssetFinancingLabel.Text = Application.Item(Session("Language") & " Finances for Asset") & " " & Session("CurrentAsset")
Else
    AssetFinancingLabel.Text = Application.Item(Session("Language") & " Asset Finances")
End If
SumLabel.Text = ""

If Not Me.Page.IsPostBack Then LoadToolTips()


If Not IsNothing(Session("RecordLockAssetID")) Then
    RecordLockAsset = Session("RecordLockAssetID")
Else
    RecordLockAsset = ""
End If

' One recordset variable is reused for every lookup query below and for the finance record.
Dim myConnection As New ADODB.Recordset()
'Retrieve Dropdown Options for this Module
If CostCategory.Items.Count < 1 Then
            ' The Items.Count < 1 guard queries a list only while it has no items, so a list that
            ' keeps its items between requests is not refilled. The blank first entry lets the
            ' user leave the field unchosen.
            CostCategory.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    ' The query goes through the business object along with the login type, login ID and session
    ' ID. DISTINCT with ORDER BY lists each category once, in alphabetical order.
    myConnection = oReportingVariable.EASelect("Select Distinct Category FROM CostCategorization where EAModule='Asset' ORDER BY Category ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
    ' An empty result skips the loop, leaving only the blank entry.
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            ' Text and value are both the stored category string, so FindByValue can later match
            ' the value saved on a finance row.
            CostCategory.Items.Add(New ListItem(myConnection.Fields("Category").Value, myConnection.Fields("Category").Value))
            myConnection.MoveNext()
        End While
    End If
     ' Closed after each fill because the same variable is opened again for the next list.
     myConnection.Close()
    oReportingVariable = Nothing
End If


If CostType.Items.Count < 1 Then
            CostType.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    myConnection = oReportingVariable.EASelect("Select Distinct Type FROM CostCategorization where EAModule='Asset' ORDER BY Type ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            CostType.Items.Add(New ListItem(myConnection.Fields("Type").Value, myConnection.Fields("Type").Value))
            myConnection.MoveNext()
        End While
    End If
     myConnection.Close()
    oReportingVariable = Nothing
End If

If CostCenterCode.Items.Count < 1 Then
            CostCenterCode.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    myConnection = oReportingVariable.EASelect("Select Distinct CostCenterCode FROM CostCenter where EAModule='Asset' ORDER BY CostCenterCode ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            CostCenterCode.Items.Add(New ListItem(myConnection.Fields("CostCenterCode").Value, myConnection.Fields("CostCenterCode").Value))
            myConnection.MoveNext()
        End While
        ' With exactly one real code the list holds it plus the blank, so Count is 2 and index 1
        ' is preselected. For example, a single cost center code is chosen for the user
        ' automatically.
        If CostCenterCode.Items.Count = 2 Then CostCenterCode.SelectedIndex = 1
    End If
     myConnection.Close()
    oReportingVariable = Nothing
End If

If CostCenterName.Items.Count < 1 Then
            CostCenterName.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    myConnection = oReportingVariable.EASelect("Select Distinct CostCenterName FROM CostCenter where EAModule='Asset' ORDER BY CostCenterName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            CostCenterName.Items.Add(New ListItem(myConnection.Fields("CostCenterName").Value, myConnection.Fields("CostCenterName").Value))
            myConnection.MoveNext()
        End While
        If CostCenterName.Items.Count = 2 Then CostCenterName.SelectedIndex = 1
    End If
     myConnection.Close()
    oReportingVariable = Nothing
End If

If BudgetCode.Items.Count < 1 Then
            BudgetCode.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    myConnection = oReportingVariable.EASelect("Select Distinct BudgetCode FROM BudgetCode where EAModule='Asset' ORDER BY BudgetCode ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            BudgetCode.Items.Add(New ListItem(myConnection.Fields("BudgetCode").Value, myConnection.Fields("BudgetCode").Value))
            myConnection.MoveNext()
        End While
        If BudgetCode.Items.Count = 2 Then BudgetCode.SelectedIndex = 1
    End If
     myConnection.Close()
    oReportingVariable = Nothing
End If


If AccountingCode.Items.Count < 1 Then
            AccountingCode.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    myConnection = oReportingVariable.EASelect("Select Distinct AccountingCode FROM AccountingCode where EAModule='Asset' ORDER BY AccountingCode  ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            AccountingCode.Items.Add(New ListItem(myConnection.Fields("AccountingCode").Value, myConnection.Fields("AccountingCode").Value))
            myConnection.MoveNext()
        End While
        If AccountingCode.Items.Count = 2 Then AccountingCode.SelectedIndex = 1
    End If
     myConnection.Close()
    oReportingVariable = Nothing
End If

If CostTerm.Items.Count < 1 Then
            CostTerm.Items.Add("")
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    ' Unlike the other lists, this query has no DISTINCT or ORDER BY, so terms appear in the order
    ' and number the table returns them.
    myConnection = oReportingVariable.EASelect("Select CostTerm FROM CostTerm where EAModule='Asset'", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        myConnection.MoveFirst()
        While Not myConnection.EOF
            CostTerm.Items.Add(New ListItem(myConnection.Fields("CostTerm").Value, myConnection.Fields("CostTerm").Value))
            myConnection.MoveNext()
        End While
        If CostTerm.Items.Count = 2 Then CostTerm.SelectedIndex = 1
    End If
     myConnection.Close()
    oReportingVariable = Nothing
End If

'If the Finance Info has already been entered scrub the empty data from textboxes
If Not Me.Page.IsPostBack AndAlso (Not IsNothing(Session("AssetID")) And Session("AssetID") = RecordLockAsset) Then RestoreDirtyData()

' Runs on every load, after the dropdowns are filled and before the locked record is copied into
' the form.
SetLoginView()

' The finance row being edited. When it is set on a first request, its fields are loaded into the
' form below.
Dim RecordLock = Session("RecordLockAssetFinanceID")

'PopulateData
If RecordLock Is Nothing = False And Not Me.Page.IsPostBack Then

    Dim myConnection2 As ADODB.Recordset
    Dim oReportingVariable = CreateObject("EasyAccess.biz")
    ' The arguments are the table, the columns, a filter on both the locked asset and the finance
    ' ID, a row limit and a sort column. CLng turns the session values into integers before they
    ' enter the filter text.
    myConnection = oReportingVariable.EAGet("Finance", "*", "EAModule = 'Asset' AND EAModuleID = " & CLng(Session("RecordLockAssetID")) & " AND FinanceID = " & CLng(RecordLock), 99999, "FinanceID", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If Not myConnection.EOF Then
        ' Each field is copied only when its column is not DBNull, so a null column leaves that
        ' control as it already was.
        If Not IsDBNull(myConnection.Fields("FinanceID").Value) Then DBID.Text = myConnection.Fields("FinanceID").Value
        If Not IsDBNull(myConnection.Fields("PurchaseOrder").Value) Then PONumber.Text = myConnection.Fields("PurchaseOrder").Value
        If Not IsDBNull(myConnection.Fields("PurchaseDate").Value) Then PurchaseDate.Text = myConnection.Fields("PurchaseDate").Value
        If Not IsDBNull(myConnection.Fields("ProjectNumber").Value) Then ProjectNumber.Text = myConnection.Fields("ProjectNumber").Value
        If Not IsDBNull(myConnection.Fields("InvoiceNumber").Value) Then InvoiceNumber.Text = myConnection.Fields("InvoiceNumber").Value
        ' If the stored value is not in the list, FindByValue returns Nothing and IndexOf returns
        ' -1, which clears the selection rather than picking a wrong item.
        If Not IsDBNull(myConnection.Fields("CostCategory").Value) Then CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(myConnection.Fields("CostCategory").Value))
        If Not IsDBNull(myConnection.Fields("Description").Value) Then Description.Text = myConnection.Fields("Description").Value
        If Not IsDBNull(myConnection.Fields("CostCenterCode").Value) Then CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(myConnection.Fields("CostCenterCode").Value))
        If Not IsDBNull(myConnection.Fields("BudgetCode").Value) Then BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(myConnection.Fields("BudgetCode").Value))
        If Not IsDBNull(myConnection.Fields("AccountingCode").Value) Then AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(myConnection.Fields("AccountingCode").Value))

        myConnection2 = New ADODB.Recordset
        If Not IsDBNull(myConnection.Fields("CostType").Value) Then CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(myConnection.Fields("CostType").Value))
        If Not IsDBNull(myConnection.Fields("UnitPrice").Value) Then UnitPrice.Text = myConnection.Fields("UnitPrice").Value
        If Not IsDBNull(myConnection.Fields("SalesTax").Value) Then SalesTax.Text = myConnection.Fields("SalesTax").Value
        If Not IsDBNull(myConnection.Fields("CostAmount").Value) Then CostAmount.Text = myConnection.Fields("CostAmount").Value
        If Not IsDBNull(myConnection.Fields("Currency").Value) Then Currency.Text = myConnection.Fields("Currency").Value
        If Not IsDBNull(myConnection.Fields("CostTerm").Value) Then CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(myConnection.Fields("CostTerm").Value))

        If Not IsDBNull(myConnection.Fields("CostDate").Value) Then CostDate.Text = myConnection.Fields("CostDate").Value


        If Not IsDBNull(myConnection.Fields("CostCenterName").Value) Then CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(myConnection.Fields("CostCenterName").Value))
        If Not IsDBNull(myConnection.Fields("Submitter").Value) Then Submitter.Text = myConnection.Fields("Submitter").Value
        ' The row's CreateDate is shown as the submit date.
        If Not IsDBNull(myConnection.Fields("CreateDate").Value) Then SubmitDate.Text = myConnection.Fields("CreateDate").Value
        If Not IsDBNull(myConnection.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = myConnection.Fields("LastModifiedDate").Value
        If Not IsDBNull(myConnection.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = myConnection.Fields("LastModifiedBy").Value
    End If
    myConnection.Close()
    oReportingVariable = Nothing
    ' The save button caption switches to the translated "Modify" once an existing row has been
    ' loaded.
    SaveFinance.Text = Application.Item(Session("Language") & " Modify")
End If

' Default criteria limit the grid to finance rows of the locked asset; for asset 42 this gives
' "EAModuleID = 42 and EAModule = 'Asset'". The default is stored only when no criteria exist, so
' earlier criteria are kept.
If IsNothing(Session("AssetFinanceSearchCriteria")) Then Session.Add("AssetFinanceSearchCriteria", "EAModuleID = " & CLng(Session("RecordLockAssetID")) & " and EAModule = 'Asset'")
If Not IsNothing(Session("AssetFinancePageIndex")) Then
    ' The saved page index is restored before BindData, so the grid shows the same page it showed
    ' before.
    DataGrid1.CurrentPageIndex = CInt(Session("AssetFinancePageIndex"))
End If
                  
' Binds the grid after the criteria and page index are in place.
BindData()

' The stored value is used as a grid row index, and that row is drawn gray on white. This must
' follow BindData because SelectedItem refers to the rows just bound.
If Not IsNothing(Session("HighlightedAssetFinanceID")) Then
    DataGrid1.SelectedIndex = CInt(Session("HighlightedAssetFinanceID"))
    DataGrid1.SelectedItem.BackColor = Color.Gray
    DataGrid1.SelectedItem.ForeColor = Color.White
End If

' Each block below counts rows related to the locked asset and marks the matching tab label bold
' and dark blue with the count. A count of zero leaves the label unchanged.
If Not IsNothing(Session("RecordLockAssetID")) Then
    Dim oDS As New DataSet
    Dim oReportingVariable 
    If Not IsNothing(Session("CurrentAsset")) Then
        oReportingVariable = CreateObject("BizClass.NET")
        ' Components are matched on the asset's name text, not its numeric ID. Single quotes are
        ' doubled to keep the SQL literal intact, so O'Brien becomes O''Brien.
        oDS = oReportingVariable.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oDS.Tables(0).Rows.Count > 0 Then
            Components.ForeColor = Color.DarkBlue
            Components.Font.Bold = True
            ' The count picks singular or plural: 1 gives "1 Component" and 3 gives "3
            ' Components".
            If oDS.Tables(0).Rows.Count = 1 Then
                Components.Text = oDS.Tables(0).Rows.Count & " Component"
            Else
                Components.Text = oDS.Tables(0).Rows.Count & " Components"
            End If
        End If
        oDS.Dispose()
        oReportingVariable = Nothing
    End If

    oReportingVariable = CreateObject("BizClass.NET")
    ' Licenses link to the asset through an AssetID column rather than the EAModule and EAModuleID
    ' pair used by the other tables.
    oDS = oReportingVariable.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & CLng(Session("RecordLockAssetID")), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Licenses.ForeColor = Color.DarkBlue
        Licenses.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            ' The count is followed by the translated word. For example, 2 rows in English give "2
            ' " followed by the Application entry "English Licenses".
            Licenses.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License")
        Else
            Licenses.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing

    oReportingVariable = CreateObject("BizClass.NET")
    oDS = oReportingVariable.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & CLng(Session("RecordLockAssetID")), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Attributes.ForeColor = Color.DarkBlue
        Attributes.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            Attributes.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute")
        Else
            Attributes.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing

    oReportingVariable = CreateObject("BizClass.NET")
    oDS = oReportingVariable.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & CLng(Session("RecordLockAssetID")), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Finance.ForeColor = Color.DarkBlue
        Finance.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            Finance.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
        Else
            Finance.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing

    oReportingVariable = CreateObject("BizClass.NET")
    oDS = oReportingVariable.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & CLng(Session("RecordLockAssetID")), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Schedule.ForeColor = Color.DarkBlue
        Schedule.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            Schedule.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule")
        Else
            Schedule.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing


    oReportingVariable = CreateObject("BizClass.NET")
    ' Associations are counted in both directions: rows where the asset is the source and rows
    ' where it is the associated target.
    oDS = oReportingVariable.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & CLng(Session("RecordLockAssetID")) & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & CLng(Session("RecordLockAssetID")) & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Associations.ForeColor = Color.DarkBlue
        Associations.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            Associations.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
        Else
            Associations.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing
        
    oReportingVariable = CreateObject("BizClass.NET")
    oDS = oReportingVariable.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & CLng(Session("RecordLockAssetID")), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Attachments.ForeColor = Color.DarkBlue
        Attachments.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            Attachments.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
        Else
            Attachments.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing

    oReportingVariable = CreateObject("BizClass.NET")
    ' Audit rows keep the record number in an ID column, so the filter uses ID instead of
    ' EAModuleID.
    oDS = oReportingVariable.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & CLng(Session("RecordLockAssetID")), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
    If oDS.Tables(0).Rows.Count > 0 Then
        Audit.ForeColor = Color.DarkBlue
        Audit.Font.Bold = True
        If oDS.Tables(0).Rows.Count = 1 Then
            Audit.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
        Else
            Audit.Text = oDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
        End If
    End If
    oDS.Dispose()
    oReportingVariable = Nothing
End If
' Normal flow falls through this label at the end of the method. When the error trap is active, an
' error also lands here and ends the load, leaving whatever was filled so far.
ErrorHandler:

End Sub

End Class
