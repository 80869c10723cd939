' Builds the finance page for one change record on every request. It first turns away contact
' logins and expired sessions, applies the session locale and remembers the referring page. It
' then fills the cost lookup drop-downs from the data layer, restores unsaved input and, on the
' first request, copies the chosen finance row into the form. Next it binds the grid with its
' saved page and highlighted row, and finally shows counts of related records on the expander
' labels. Session values carry the shared state: the locked change and finance IDs, language,
' login identity, grid page and highlight. The drop-downs must be filled before any value is
' selected in them, and the grid page must be set before binding.
Imports System.Data.SqlTypes
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports Microsoft.VisualBasic


Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page


#Region "Page Events"

    ''' <summary>
    ''' Runs on the first request and on every postback. Drop-down filling and the expander counts
    ''' repeat on each pass, while loading the record, tooltips and translation happen only on the
    ''' first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Error trapping is on only when Tracing is exactly "False". Any error then jumps to L0,
        ' which leaves the page half filled and shows the error in a message box. With any other
        ' setting, errors propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If

        ' Contact-type logins may not use this page and are sent to their console page. Or
        ' evaluates both comparisons, and the redirect ends the response, so no later step runs
        ' for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""
        ' The locale is applied only when one is stored and is nonzero. It then governs how the
        ' dates and amounts copied into text boxes below are formatted.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' A session with no LoggedIn value is treated as timed out, and the login page is told so
        ' through its query string.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' LastPage is recorded only on the first request and only when the referrer is some other
        ' page. A reload or a link from ChangeFinance.aspx itself therefore keeps the page that
        ' first opened this one. For example, arriving from a change form stores that form's URL,
        ' and a later refresh leaves it unchanged.
        If Not Page.IsPostBack AndAlso Not IsNothing(Request.UrlReferrer) AndAlso InStr(Request.UrlReferrer.ToString, "ChangeFinance.aspx") < 1 Then
            Session.Remove("LastPage")
            Session.Add("LastPage", Request.UrlReferrer.ToString)
        End If

        ' The sum label is cleared on every pass, so a total written during an earlier request is
        ' not shown again.
        SumLabel.Text = ""

        If Not Page.IsPostBack Then
            ' Tooltips are set only on the first request.
            LoadToolTips()
        End If

        'Translate all of the static text into the user's language
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            ' English text is already in the markup, so translation runs only for other languages
            ' and only on the first request.
            Translate()
        End If

        Dim RecordLockChangeFinanceID As Object, RecordLockChangeID As String

        ' The header text comes from the application-wide phrase table, keyed by language plus
        ' phrase. With a locked change, the change ID is appended, e.g. the "Finances for Change"
        ' phrase followed by " 42". Without one, the ID is an empty string and the generic heading
        ' is used.
        If Not IsNothing(Session("RecordLockChangeID")) Then
            RecordLockChangeID = Session("RecordLockChangeID")
            ChangeFinancesLabel.Text = Application.Item(Session("Language") & " Finances for Change") & " " & Session("RecordLockChangeID")
        Else
            RecordLockChangeID = ""
            ChangeFinancesLabel.Text = Application.Item(Session("Language") & " Change Finances")
        End If

        ' This one recordset variable is reassigned by each lookup query and by the record load,
        ' and is closed after each use.
        Dim oRs As New ADODB.Recordset

        'Most of the drop downs' datasources are all the same for every request
        'just bind them on the first pass
        If CostCategory.Items.Count < 1 Then
            ' A blank first item means "nothing chosen". The Items.Count check above only passes
            ' while the list is empty, so after the first fill, view state keeps the items and no
            ' query runs again.
            CostCategory.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            ' Reads the distinct categories for the Change module in ascending order. Each value
            ' serves as both the item text and the item value, which lets the record load below
            ' select by the stored text.
            oRs = objectCall.EASelect("Select Distinct Category FROM CostCategorization where EAModule='Change' ORDER BY Category ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' An empty result leaves only the blank item. CostCategory and CostType never
            ' auto-select, unlike the lists below.
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    CostCategory.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("Category").Value, oRs.Fields("Category").Value))
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'CostCategory

        If CostType.Items.Count < 1 Then
            CostType.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            oRs = objectCall.EASelect("Select Distinct Type FROM CostCategorization where EAModule='Change' ORDER BY Type ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    CostType.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("Type").Value, oRs.Fields("Type").Value))
                    oRs.MoveNext()
                End While
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'CostType

        If CostCenterCode.Items.Count < 1 Then
            CostCenterCode.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            oRs = objectCall.EASelect("Select Distinct CostCenterCode FROM CostCenter where EAModule='Change' ORDER BY CostCenterCode ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    CostCenterCode.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("CostCenterCode").Value, oRs.Fields("CostCenterCode").Value))
                    oRs.MoveNext()
                End While
                ' Exactly two items means the blank entry plus one real value, so that value is
                ' preselected. For example, with only "CC100" available the items are "" and
                ' "CC100", and index 1 is chosen.
                If CostCenterCode.Items.Count = 2 Then
                    CostCenterCode.SelectedIndex = 1
                End If
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'CostCenterCode

        If CostCenterName.Items.Count < 1 Then
            CostCenterName.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            oRs = objectCall.EASelect("Select Distinct CostCenterName FROM CostCenter where EAModule='Change' ORDER BY CostCenterName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    CostCenterName.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("CostCenterName").Value, oRs.Fields("CostCenterName").Value))
                    oRs.MoveNext()
                End While
                ' Cost center names follow the same single-value preselection rule as the codes,
                ' but the two lists are filled and selected independently of each other.
                If CostCenterName.Items.Count = 2 Then
                    CostCenterName.SelectedIndex = 1
                End If
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'CostCenterName

        If BudgetCode.Items.Count < 1 Then
            BudgetCode.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            oRs = objectCall.EASelect("Select Distinct BudgetCode FROM BudgetCode where EAModule='Change' ORDER BY BudgetCode ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    BudgetCode.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("BudgetCode").Value, oRs.Fields("BudgetCode").Value))
                    oRs.MoveNext()
                End While
                ' Preselects the budget code when the data layer returns exactly one value.
                If BudgetCode.Items.Count = 2 Then
                    BudgetCode.SelectedIndex = 1
                End If
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'BudgetCode

        If AccountingCode.Items.Count < 1 Then
            AccountingCode.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            oRs = objectCall.EASelect("Select Distinct AccountingCode FROM AccountingCode where EAModule='Change' ORDER BY AccountingCode  ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    AccountingCode.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("AccountingCode").Value, oRs.Fields("AccountingCode").Value))
                    oRs.MoveNext()
                End While
                ' Preselects the accounting code when exactly one exists.
                If AccountingCode.Items.Count = 2 Then
                    AccountingCode.SelectedIndex = 1
                End If
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'AccountingCode

        If CostTerm.Items.Count < 1 Then
            CostTerm.Items.Add("")
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            ' Unlike the other lists, this query has no DISTINCT or ORDER BY. Terms therefore
            ' appear in the order the data layer returns them, and repeated rows stay in the list.
            oRs = objectCall.EASelect("Select CostTerm FROM CostTerm where EAModule='Change'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                While oRs.EOF = False
                    CostTerm.Items.Add(New Web.UI.WebControls.ListItem(oRs.Fields("CostTerm").Value, oRs.Fields("CostTerm").Value))
                    oRs.MoveNext()
                End While
                If CostTerm.Items.Count = 2 Then
                    CostTerm.SelectedIndex = 1
                End If
            End If
            oRs.Close()
            objectCall = Nothing
        End If  'CostTerm

        If Page.IsPostBack = False Then
            ' Restoring unsaved input runs only when the change it was stored for is the one now
            ' locked. It runs after the drop-downs are filled so stored selections can match their
            ' items. It also runs before the record load, which overwrites every field whose
            ' column is not null.
            If Not IsNothing(Session("ChangeID")) And Session("ChangeID") = RecordLockChangeID Then
                RestoreDirtyData()
            End If
        End If

        SetLoginView()

        'Get info from database and insert into labels
        RecordLockChangeFinanceID = Session("RecordLockChangeFinanceID")
        ' The record is loaded only on the first request and only when a finance ID is in session.
        ' Postbacks keep what the user has typed. The filter names the module, change and finance
        ' ID, and only the first returned row is read.
        If Not RecordLockChangeFinanceID Is Nothing And Page.IsPostBack = False Then
            Dim objectCall As Object
            objectCall = CreateObject("EasyAccess.biz")
            oRs = objectCall.EAget("Finance", "*", "EAModule = 'Change' AND EAModuleID = " & RecordLockChangeID & " AND FinanceID = " & RecordLockChangeFinanceID, 99999, "FinanceID", Session("LoginType"), Session("LoginID"), Session.SessionID)

            ChangeFinancesLabel.Text = Application.Item(Session("Language") & " Finances for Change") & " " & Session("RecordLockChangeID")

            If Not oRs.EOF Then
                ' Every field is copied only when its column is not DBNull. A null column leaves
                ' the control with whatever it already holds, whether blank, preselected or
                ' restored.
                If Not IsDBNull(oRs.Fields("FinanceID").Value) Then DBID.Text = oRs.Fields("FinanceID").Value
                If Not IsDBNull(oRs.Fields("PurchaseOrder").Value) Then PONumber.Text = oRs.Fields("PurchaseOrder").Value
                If Not IsDBNull(oRs.Fields("PurchaseDate").Value) Then PurchaseDate.Text = oRs.Fields("PurchaseDate").Value
                If Not IsDBNull(oRs.Fields("ProjectNumber").Value) Then ProjectNumber.Text = oRs.Fields("ProjectNumber").Value
                If Not IsDBNull(oRs.Fields("InvoiceNumber").Value) Then InvoiceNumber.Text = oRs.Fields("InvoiceNumber").Value

                ' Selects the list item whose value matches the stored text. When no item matches,
                ' FindByValue gives Nothing, IndexOf gives -1, and SelectedIndex -1 clears the
                ' selection, so the blank first item shows. For example, a category removed from
                ' the lookup table displays as blank.
                If Not IsDBNull(oRs.Fields("CostCategory").Value) Then CostCategory.SelectedIndex = CostCategory.Items.IndexOf(CostCategory.Items.FindByValue(oRs.Fields("CostCategory").Value))
                If Not IsDBNull(oRs.Fields("Description").Value) Then Description.Text = oRs.Fields("Description").Value
                If Not IsDBNull(oRs.Fields("CostCenterCode").Value) Then CostCenterCode.SelectedIndex = CostCenterCode.Items.IndexOf(CostCenterCode.Items.FindByValue(oRs.Fields("CostCenterCode").Value))
                If Not IsDBNull(oRs.Fields("BudgetCode").Value) Then BudgetCode.SelectedIndex = BudgetCode.Items.IndexOf(BudgetCode.Items.FindByValue(oRs.Fields("BudgetCode").Value))
                If Not IsDBNull(oRs.Fields("AccountingCode").Value) Then AccountingCode.SelectedIndex = AccountingCode.Items.IndexOf(AccountingCode.Items.FindByValue(oRs.Fields("AccountingCode").Value))

                Dim oRs2 As New ADODB.Recordset

                If Not IsDBNull(oRs.Fields("CostType").Value) Then CostType.SelectedIndex = CostType.Items.IndexOf(CostType.Items.FindByValue(oRs.Fields("CostType").Value))
                ' Numeric and date columns are turned into text through the current session
                ' culture. A different LCID therefore changes the decimal and date format shown
                ' here.
                If Not IsDBNull(oRs.Fields("UnitPrice").Value) Then UnitPrice.Text = oRs.Fields("UnitPrice").Value
                If Not IsDBNull(oRs.Fields("SalesTax").Value) Then SalesTax.Text = oRs.Fields("SalesTax").Value
                If Not IsDBNull(oRs.Fields("CostAmount").Value) Then CostAmount.Text = oRs.Fields("CostAmount").Value
                If Not IsDBNull(oRs.Fields("Currency").Value) Then Currency.Text = oRs.Fields("Currency").Value
                If Not IsDBNull(oRs.Fields("CostTerm").Value) Then CostTerm.SelectedIndex = CostTerm.Items.IndexOf(CostTerm.Items.FindByValue(oRs.Fields("CostTerm").Value))
                If Not IsDBNull(oRs.Fields("CostDate").Value) Then CostDate.Text = oRs.Fields("CostDate").Value
                If Not IsDBNull(oRs.Fields("CostCenterName").Value) Then CostCenterName.SelectedIndex = CostCenterName.Items.IndexOf(CostCenterName.Items.FindByValue(oRs.Fields("CostCenterName").Value))

                ' Audit fields are display-only labels filled from the stored row.
                If Not IsDBNull(oRs.Fields("Submitter").Value) Then _
                Submitter.Text = oRs.Fields("Submitter").Value
                If Not IsDBNull(oRs.Fields("CreateDate").Value) Then _
                SubmitDate.Text = oRs.Fields("CreateDate").Value
                If Not IsDBNull(oRs.Fields("LastModifiedDate").Value) Then _
                LastModifiedDate.Text = oRs.Fields("LastModifiedDate").Value
                If Not IsDBNull(oRs.Fields("LastModifiedBy").Value) Then _
                LastModifiedBy.Text = oRs.Fields("LastModifiedBy").Value
            End If
            ' The recordset is closed whether or not a row was found.
            oRs.Close()
            objectCall = Nothing

            ' The save button's text switches to the translated "Modify" phrase once an existing
            ' record has been requested.
            SaveFinance.Text = Application.Item(Session("Language") & " Modify")
        End If

        ' The grid filter defaults to this change's finances. It is stored only when absent, so a
        ' value already in session is used as is.
        If IsNothing(Session("ChangeFinanceSearchCriteria")) Then
            Session.Add("ChangeFinanceSearchCriteria", "EAModuleID = " & Session("RecordLockChangeID") & " and EAModule = 'Change'")
        End If

        ' The saved page index must be in place before BindData, or the grid would bind its first
        ' page and then show the wrong rows.
        If Not IsNothing(Session("ChangeFinancePageIndex")) Then
            DataGrid1.CurrentPageIndex = Session("ChangeFinancePageIndex")
        End If

        'bind the data after the datagrid currentpageindex has been properly set but before
        'the selected row is highlighted - othewise, the selection disappears(?)
        BindData()

        'highlight the selected row in the datagrid
        If Not IsNothing(Session("HighlightedChangeFinanceID")) AndAlso CInt(Session("HighlightedChangeFinanceID")) < DataGrid1.Items.Count Then
            ' The stored value is a row index within the current grid page, and the check above
            ' keeps it below the number of rows bound. For example, a stored 3 with only two rows
            ' on the page gives no highlight. The colours are set on the item itself rather than
            ' through a grid style.
            DataGrid1.SelectedIndex = Session("HighlightedChangeFinanceID")
            DataGrid1.SelectedItem.BackColor = Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = Drawing.Color.White
        End If

        '********* EXPANDER CONTROLS
        Dim controlDS As DataSet
        ' Each block below asks a new business object for one related table and sets the matching
        ' label to a count plus the singular or plural phrase. For example, 1 row gives "1
        ' Worklog" and 3 rows give "3 Worklogs". With no rows, the label is not touched.
        Dim bizObject As Object

        'Get all associated Worklogs and insert into label
        controlDS = New DataSet
        bizObject = CreateObject("BizClass.NET")
        ' Work logs are matched on their ChangeID column. The other blocks match on the EAModule
        ' and EAModuleID pair.
        controlDS = bizObject.EAGet("ChangeWorkLog", "ChangeID", "ChangeID = " & Session("RecordLockChangeID"), 999, "WorkLogDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' Tables(0) is read directly, so the call is expected to return at least one table even
        ' when no rows match.
        If controlDS.Tables(0).Rows.Count > 0 Then
            Worklogs.ForeColor = Drawing.Color.DarkBlue
            Worklogs.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Worklogs.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklog")
            Else
                Worklogs.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Worklogs")
            End If
        End If
        ' The dataset is disposed and the object reference dropped before the next block creates
        ' its own.
        controlDS.Dispose()
        bizObject = Nothing

        'Get all associated ImpactedAreas and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' Impacted areas are counted only for this change, using the same module and ID pair as
        ' the finance lookup above.
        controlDS = bizObject.EAGet("ImpactedArea", "ImpactedAreaID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ImpactedAreaID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            ImpactedAreas.ForeColor = Drawing.Color.DarkBlue
            ImpactedAreas.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                ImpactedAreas.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Area")
            Else
                ImpactedAreas.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Impacted Areas")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing


        'Get all associated Tasks and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' Tasks use the same module and ID filter. Only the number of rows matters here, not the
        ' sort order passed.
        controlDS = bizObject.EAGet("Task", "TaskID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "TaskID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            Task.ForeColor = Drawing.Color.DarkBlue
            Task.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Task.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Task")
            Else
                Task.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Tasks")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing

        'Get all associated Approvals and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' Approvals linked to this change are counted the same way.
        controlDS = bizObject.EAGet("Approval", "ApprovalID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "ApprovalID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            Approvals.ForeColor = Drawing.Color.DarkBlue
            Approvals.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Approvals.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approval")
            Else
                Approvals.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Approvals")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing

        'Get all associated Finances and insert into label
        bizObject = CreateObject("BizClass.NET")
        'Get Finances
        controlDS = bizObject.EAGet("Finance", "FinanceID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        ' This count covers every finance row of the change, not just the current grid page.
        If controlDS.Tables(0).Rows.Count > 0 Then
            Finance.ForeColor = Drawing.Color.DarkBlue
            Finance.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Finance.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
            Else
                Finance.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing

        'Get all associated Associations and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' An association is counted whether this change is its source or its target. A link
        ' recorded in both directions therefore adds two to the count.
        controlDS = bizObject.EAGet("Association", "AssociationID", "(EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID") & ") or (AssociatedEAModule = 'Change' and AssociatedEAModuleID = " & Session("RecordLockChangeID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            Associations.ForeColor = Drawing.Color.DarkBlue
            Associations.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Associations.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
            Else
                Associations.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing


        'Get all associated Attachments and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' Attachments are counted through the same module and ID filter.
        controlDS = bizObject.EAGet("Attachments", "AttachmentID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            Attachments.ForeColor = Drawing.Color.DarkBlue
            Attachments.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Attachments.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
            Else
                Attachments.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing

        'Get all associated Audits and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' Audit rows key the change through a column named ID rather than EAModuleID.
        controlDS = bizObject.EAGet("Audit", "AuditID", "EAModule = 'Change' and ID = " & Session("RecordLockChangeID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            Audit.ForeColor = Drawing.Color.DarkBlue
            Audit.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Audit.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
            Else
                Audit.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing

        'Get all associated Attributes and insert into label
        bizObject = CreateObject("BizClass.NET")
        ' Attributes are shown to the user under the "Request Field" phrases rather than their
        ' table name.
        controlDS = bizObject.EAGet("Attribute", "AttributeID", "EAModule = 'Change' and EAModuleID = " & Session("RecordLockChangeID"), 999, "EAModuleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If controlDS.Tables(0).Rows.Count > 0 Then
            Attributes.ForeColor = Drawing.Color.DarkBlue
            Attributes.Font.Bold = True
            If controlDS.Tables(0).Rows.Count = 1 Then
                Attributes.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Field")
            Else
                Attributes.Text = controlDS.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Request Fields")
            End If
        End If
        controlDS.Dispose()
        bizObject = Nothing

' Target of the error trap set at the top. Reaching this label through a trapped error skips every
' step that had not yet run and shows the error (a redirect's thread abort is no error to show).
L0:
        ' Normal completion also reaches this line. Err.Number is then 0, so no message is shown.
        If Err.Number <> 0 AndAlso Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ShowMessage(Err.Description)
    End Sub

#End Region

End Class
