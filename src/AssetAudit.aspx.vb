''' <summary>
''' Shows one asset's audit trail, or its open incidents, in a paged grid, along with counts of the
''' records linked to it. The asset comes from the session keys RecordLockAssetID and CurrentAsset,
''' which other pages set. On each load, Page_Load translates labels on the first request, shows a
''' count on each related-record link and calls BindData. BindData reads the session value
''' AssetAuditShowInDatagrid to choose between audit and incident mode, rebuilds the grid columns
''' for that mode and fills the pager text. The click handlers mostly update session flags and
''' redirect. ShowAuditEntries and ShowAssetIncidents instead switch the mode and rebind in place.
''' </summary>
Public Class AssetAudit
    Inherits System.Web.UI.Page

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iAssetID
        ' Error trapping is only turned on when Tracing is anything other than "False". In that
        ' case any runtime error jumps to the empty ErrorHandler label and the Sub simply ends,
        ' without a message. When Tracing is "False", errors are raised normally.
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        ' Contact logins cannot use this page and are sent to their console page. A
        ' single-argument Redirect ends the response, so nothing below runs for them.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ErrorMessage.Text = ""

        ' A stored locale of zero or none leaves the session's default locale in place. Any other
        ' value sets the culture used for dates and numbers written to the page.
        If Not IsNothing(Session("LCID")) AndAlso Session("LCID") <> 0 Then
            Session.LCID = Session("LCID")

        End If


        ' Translated text only needs to be set on the first request, because label text carries
        ' over postbacks in view state. A later translation would also overwrite the counts set
        ' further down.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Call Translate()
        End If


        If Not IsNothing(Session("CurrentAsset")) Then
            ' Application("Item") is a lookup keyed by the language name followed by the English
            ' phrase, for example "French Audit for Asset". The asset name is HTML-encoded because
            ' it is stored data placed into markup.
            AuditLabel.Text = Application("Item")(Session("Language") & " Audit for Asset") & " " & Server.HtmlEncode(Session("CurrentAsset"))
        Else
            AuditLabel.Text = Application("Item")(Session("Language") & " Asset Audit")
        End If

        ' iAssetID stays Nothing when no asset is locked. In that case the method exits before any
        ' counts or grid binding.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            iAssetID = Session("RecordLockAssetID")
        End If

        If iAssetID Is Nothing Then
            Exit Sub
        ElseIf iAssetID = -1 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application("Item")(Session("Language") & " Your current Change license has expired, your 90 day free trial may have expired. Please contact BeldaLiaHelpDesk sales at 800-555-0100 or 800-555-0199, or visit our web site at http://www.BeldaLia.example") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            ' BindData runs on every load, including postbacks. Because Page_Load runs before
            ' control events, a paging or mode-switch click binds the grid here first, and then
            ' its own handler binds it again with the new settings.
            Call BindData()
        End If

        If Not IsNothing(Session("RecordLockAssetID")) Then
            Dim dsData As New Data.DataSet
            Dim objBizClass
            Dim dataView1 As Data.DataView
            ' Components are matched by the asset's name rather than its ID. Single quotes in the
            ' name are doubled so the name stays one SQL string literal inside the filter.
            If Not IsNothing(Session("CurrentAsset")) Then
                objBizClass = CreateObject("BizClass.NET")
                dsData = objBizClass.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                ' The same pattern repeats for each related table. When at least one row comes
                ' back, the link turns dark blue and bold and shows the count, with the singular
                ' word when exactly one row is found. For example, three rows give "3 Components".
                ' With zero rows, the link keeps its plain label text.
                If dsData.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = Drawing.Color.DarkBlue
                    Components.Font.Bold = True
                    If dsData.Tables(0).Rows.Count = 1 Then
                        Components.Text = dsData.Tables(0).Rows.Count & " Component"
                    Else
                        Components.Text = dsData.Tables(0).Rows.Count & " Components"
                    End If
                End If
                dsData.Dispose()
                objBizClass = Nothing
            End If


            '****************************************************************************************
            objBizClass = CreateObject("BizClass.NET")
            ' Licenses are matched on AssetID directly. The tables that follow match on the pair
            ' EAModule = 'Asset' and EAModuleID instead.
            dsData = objBizClass.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    ' For licenses, the singular and plural words go through the translation
                    ' lookup. For components above, the words are fixed English text.
                    Licenses.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " License")
                Else
                    Licenses.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Licenses")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing


            objBizClass = CreateObject("BizClass.NET")
            dsData = objBizClass.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attribute")
                Else
                    Attributes.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attributes")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing

            objBizClass = CreateObject("BizClass.NET")
            dsData = objBizClass.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    Finances.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Finance")
                Else
                    Finances.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Finances")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing

            objBizClass = CreateObject("BizClass.NET")
            dsData = objBizClass.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Schedule")
                Else
                    Schedule.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Schedules")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing


            objBizClass = CreateObject("BizClass.NET")
            ' An association counts when the asset appears on either side of it. So a link from
            ' this asset to another record, and a link from another record to this asset, each add
            ' one.
            dsData = objBizClass.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    Associations.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Association")
                Else
                    Associations.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Associations")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing


            objBizClass = CreateObject("BizClass.NET")
            dsData = objBizClass.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachment")
                Else
                    Attachments.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Attachments")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing


            objBizClass = CreateObject("BizClass.NET")
            ' Audit rows use the ID column, not EAModuleID, which is the same filter BindData uses
            ' to fill the grid. This keeps the count on the Audit link equal to the number of rows
            ' the grid pages through in audit mode, as long as neither query hits its row limit.
            dsData = objBizClass.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If dsData.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If dsData.Tables(0).Rows.Count = 1 Then
                    Audit.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Audit")
                Else
                    Audit.Text = dsData.Tables(0).Rows.Count & " " & Application("Item")(Session("Language") & " Audits")
                End If
            End If
            dsData.Dispose()
            objBizClass = Nothing

        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sets the default, translated text for every link and label. Links with no related records
    ''' keep this text, because Page_Load only replaces it when a count is above zero.
    ''' </summary>
    Private Sub Translate()
        AssetSearch.Text = Application("Item")(Session("Language") & " Search")
        Asset.Text = Application("Item")(Session("Language") & " Asset")
        Components.Text = Application("Item")(Session("Language") & " Components")
        Attributes.Text = Application("Item")(Session("Language") & " Attributes")
        Finances.Text = Application("Item")(Session("Language") & " Finances")
        Attachments.Text = Application("Item")(Session("Language") & " Attachments")
        Associations.Text = Application("Item")(Session("Language") & " Associations")
        Audit.Text = Application("Item")(Session("Language") & " Audit")
        Schedule.Text = Application("Item")(Session("Language") & " Schedule")
        CreateNewComponents.Text = Application("Item")(Session("Language") & " Create New Component")

        AuditLabel.Text = Application("Item")(Session("Language") & " Asset Audit")
        MainConsole.Text = Application("Item")(Session("Language") & " Main Console")
        AssetConsole.Text = Application("Item")(Session("Language") & " Asset Console")
        HelpLink.Text = Application("Item")(Session("Language") & " Help")
        ChangeSettings.Text = Application("Item")(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application("Item")(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application("Item")(Session("Language") & " Create New Asset")
        Logout.Text = Application("Item")(Session("Language") & " Logout")
        Licenses.Text = Application("Item")(Session("Language") & " Licenses")

    End Sub


    Private Sub Logout_Click(sender As Object, e As EventArgs) Handles Logout.Click


        ' exit the session, cleaning it up
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        ' The session is discarded before the redirect, so the login page starts with no language,
        ' asset or mode values left over.
        Session.Abandon()

        ' redirect to the login page
        Response.Redirect("Login.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub GoBack_Click(sender As Object, e As EventArgs)
        Response.Redirect("Asset.aspx")
    End Sub


    Private Sub MainConsole_Click(sender As Object, e As EventArgs) Handles MainConsole.Click
        Response.Redirect(Session("ConsolePage"))

    End Sub

    Private Sub ChangeSettings_Click(sender As Object, e As EventArgs) Handles ChangeSettings.Click

        Response.Redirect("ChangeProfile.aspx")

    End Sub

    ''' <summary>
    ''' The grid has already been bound with the old page index during Page_Load. Setting the new
    ''' index and binding again makes the grid render the requested page in whichever mode is
    ''' current.
    ''' </summary>
    Private Sub DataGrid1_Paged(sender As Object, e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Call BindData()
    End Sub

    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        ' Each mode gives its button column a different command name, and that name is how this
        ' handler tells an audit-row click from an incident-row click. In audit mode the data key
        ' is AuditID, and here it is read but nothing further is done with it.
        If e.CommandName = "AuditField_Click" Then
            Dim strAuditEntriesID As String
            strAuditEntriesID = DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer))

        End If

        If e.CommandName = "IncidentID_Click" Then
            Dim iIncidentID As String
            ' In incident mode the grid's DataKeyField is C1, so DataKeys returns the incident ID
            ' of the clicked row.
            iIncidentID = DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer))
            Dim objBizClass As New BizClass
            objBizClass.ClearIncidentDirtyData()
            objBizClass = Nothing

            ' Remove followed by Add leaves exactly one entry holding the clicked ID. Removing the
            ' lock, worklog-highlight and redirect keys stops Incident.aspx from picking up state
            ' left by an earlier incident.
            Session.Remove("RecordLockIncidentIDTryAndGetLock")
            Session.Add("RecordLockIncidentIDTryAndGetLock", iIncidentID)
            Session.Remove("IncidentLocked")
            Session.Remove("HighlightedWorklogEntry")
            Session.Remove("HighlightedWorklogDate")
            Session.Remove("HighlightedWorklogDuration")
            Session.Remove("HighlightedWorklog")
            Session.Remove("RecordLockWorklogID")
            Session.Remove("Priority1Redirect")
            Session.Remove("OpenIncidentRedirect")
            Response.Redirect("Incident.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Fills DataGrid1 according to the session mode. "AuditEntries" shows the change history, and
    ''' "Incidents" shows open incidents for the asset. Without a locked asset it returns without
    ''' touching the grid.
    ''' </summary>
    Sub BindData()
        Dim iAssetID
        Dim dsData As New Data.DataSet
        Dim objBizClass
        Dim dataView1 As Data.DataView
        Dim sIncidentIDLabel As String
        Dim sContactLabel As String
        Dim sStatusLabel As String
        Dim sPriortyLabel As String
        Dim sSummaryLabel As String
        Dim sSortField As String
        Dim SQLCommand As String
        Dim rsData As New ADODB.Recordset


        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If


        iAssetID = Session("RecordLockAssetID")
        If iAssetID Is Nothing Then
            Exit Sub
        End If

        ' The first bind in a session defaults to audit mode. The choice then lasts for later
        ' requests until one of the Show buttons changes it.
        If IsNothing(Session("AssetAuditShowInDatagrid")) Then
            Session.Add("AssetAuditShowInDatagrid", "AuditEntries")
        End If

        Dim RowCount

        ' This filter matches the one Page_Load uses for the Audit count, so the count and the
        ' grid total agree.
        Dim strSearchCriteria As String = "ID = " & iAssetID & " And EAModule = 'Asset'"
        Dim iMaxRows As Object
        iMaxRows = Session("MaxRows")

        Dim sSortByField As Object = Session("gbl_SortByField")
        Dim sSortByOrder As Object = Session("gbl_SortByOrder")

        objBizClass = CreateObject("BizClass.NET")

        If Session("AssetAuditShowInDatagrid") = "AuditEntries" Then


            ' The query returns all columns, up to 9999 rows, newest first. RowCount keeps the
            ' total number of rows returned, which the "Of" part of the pager text shows, while
            ' the grid shows only one page of them.
            dsData = objBizClass.EAGet("Audit", "*", strSearchCriteria, 9999, "AuditDate Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            RowCount = dsData.Tables(0).Rows.Count

            ' Columns are cleared and rebuilt on every bind so the audit and incident column sets
            ' never mix. DataKeyField is set before binding so that DataKeys holds each row's
            ' AuditID.
            DataGrid1.Columns.Clear()
            DataGrid1.DataKeyField = "AuditID"
            Dim AuditField As New System.Web.UI.WebControls.ButtonColumn
            AuditField.HeaderText = Application("Item")(Session("Language") & " Field")
            AuditField.DataTextField = "AuditField"
            AuditField.CommandName = "AuditField_Click"
            AuditField.ItemStyle.ForeColor = Drawing.Color.Blue
            DataGrid1.Columns.Add(AuditField)
            Dim AuditMod As New System.Web.UI.WebControls.BoundColumn
            AuditMod.HeaderText = Application("Item")(Session("Language") & " Agent")
            AuditMod.DataField = "AgentID"
            DataGrid1.Columns.Add(AuditMod)
            Dim BeforeValue As New System.Web.UI.WebControls.BoundColumn
            BeforeValue.HeaderText = Application("Item")(Session("Language") & " Before Value")
            BeforeValue.DataField = "BeforeValue"
            DataGrid1.Columns.Add(BeforeValue)
            Dim AfterValue As New System.Web.UI.WebControls.BoundColumn
            AfterValue.HeaderText = Application("Item")(Session("Language") & " AfterValue")
            AfterValue.DataField = "AfterValue"
            DataGrid1.Columns.Add(AfterValue)
            Dim AuditDate As New System.Web.UI.WebControls.BoundColumn
            AuditDate.HeaderText = Application("Item")(Session("Language") & " AuditDate")
            AuditDate.DataField = "AuditDate"
            DataGrid1.Columns.Add(AuditDate)
            ' Values are encoded before binding because bound columns write their cell text
            ' without encoding it.
            HtmlEncodeTextColumns(dsData.Tables(0))
            DataGrid1.DataSource = dsData.Tables(0)
            DataGrid1.DataBind()

            ' When no rows come back, the pager label and the grid are hidden and the count text
            ' is cleared.
            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                    NumFoundLabel.Text = ""
                Else
                    NumFoundLabel.Text = ""
                    NumFoundLabel.ForeColor = Drawing.Color.White
                End If
            Else
                ' CurrentPageIndex starts at zero, so index 1 out of three pages reads "Viewing
                ' Page 2 Of 3". PageCount is only correct after DataBind has run.
                PageLabel1.Text = Application("Item")(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application("Item")(Session("Language") & " Of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Drawing.Color.White
                DataGrid1.Visible = True
                Dim PageFrom As Integer
                ' This formula assumes twenty rows per page. For example, with page index 2 and 7
                ' rows on that page, PageFrom is 3*20-19 = 41 and PageTo is 41+7-1 = 47, so the
                ' text reads "Displaying 41-47 Of 47".
                PageFrom = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                Dim PageTo As Integer
                PageTo = PageFrom + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & PageFrom & "-" & PageTo & " " & Application("Item")(Session("Language") & " Of") & " " & RowCount
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
            dsData.Dispose()
            objBizClass = Nothing
            ' **********************************************
        End If

        If Session("AssetAuditShowInDatagrid") = "Incidents" Then


            ' The query selects incidents whose IncidentAssetID is in the Asset value returned by
            ' the subquery for the locked asset ID. The status and IncidentID conditions are
            ' written inside that subquery. The columns are renamed C1 to C5, with C2 built from
            ' the first and last name. The row limit comes from the MaxRows session value, not a
            ' fixed number.
            dsData = objBizClass.EAGet("Incident", "IncidentID as C1, FirstName + ' ' + LastName as C2, Status as C3, Priority as C4, Summary as C5", "IncidentAssetID in (Select Asset as IncidentAssetID from Asset where AssetID = " & Session("RecordLockAssetID") & " And (Status <> 'Closed' and Status <> 'Resolved') and IncidentID > 0)", Session("MaxRows"), "IncidentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            RowCount = dsData.Tables(0).Rows.Count
            sIncidentIDLabel = Application("Item")(Session("Language") & " IncidentID")
            sContactLabel = Application("Item")(Session("Language") & " Contact")
            sStatusLabel = Application("Item")(Session("Language") & " Status")
            sPriortyLabel = Application("Item")(Session("Language") & " Priority")
            sSummaryLabel = Application("Item")(Session("Language") & " Summary")
            ' This value becomes the button column's CommandName. DataGrid1_Click checks for
            ' exactly this string before it opens the incident.
            sSortField = "IncidentID_Click"

            rsData.Sort = Session("CompanySearchSortColumn") & " " & Session("CompanySearchSortOrder")

            DataGrid1.Columns.Clear()
            ' Setting C1 as the key makes DataKeys hold incident IDs while this mode is active.
            DataGrid1.DataKeyField = "C1"
            Dim IncidentID As New System.Web.UI.WebControls.ButtonColumn
            IncidentID.HeaderText = sIncidentIDLabel
            IncidentID.DataTextField = "C1"
            IncidentID.SortExpression = "C1"
            IncidentID.CommandName = sSortField
            IncidentID.ItemStyle.ForeColor = Drawing.Color.Blue
            DataGrid1.Columns.Add(IncidentID)
            Dim LastName As New System.Web.UI.WebControls.BoundColumn
            LastName.HeaderText = sContactLabel
            LastName.DataField = "C2"
            LastName.SortExpression = "C2"
            DataGrid1.Columns.Add(LastName)
            Dim Status As New System.Web.UI.WebControls.BoundColumn
            Status.HeaderText = sStatusLabel
            Status.DataField = "C3"
            Status.SortExpression = "C3"
            DataGrid1.Columns.Add(Status)
            Dim Priority As New System.Web.UI.WebControls.BoundColumn
            Priority.HeaderText = sPriortyLabel
            Priority.DataField = "C4"
            Priority.SortExpression = "C4"
            DataGrid1.Columns.Add(Priority)
            Dim Summary As New System.Web.UI.WebControls.BoundColumn
            Summary.HeaderText = sSummaryLabel
            Summary.DataField = "C5"
            DataGrid1.Columns.Add(Summary)
            ' The grid throws if CurrentPageIndex is at or past PageCount. A page index left over
            ' from a longer audit list would break a shorter incident list, so twenty rows or fewer
            ' (a single page), or a page index past the last page, start at page 0.
            If RowCount <= 20 OrElse DataGrid1.CurrentPageIndex * 20 >= RowCount Then
                ' For example, with 25 rows, page index 1 stays as it is because 20 < 25. Page
                ' index 2 is reset to 0 because 40 >= 25.
                DataGrid1.CurrentPageIndex = 0
            End If
            ' Encoding comes after the page-index check and before binding, the same as in audit
            ' mode, so incident summaries and names render as plain text.
            HtmlEncodeTextColumns(dsData.Tables(0))
            DataGrid1.DataSource = dsData.Tables(0)
            DataGrid1.DataBind()

            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = ""
            Else
                PageLabel1.Text = Application("Item")(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application("Item")(Session("Language") & " Of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = Drawing.Color.White
                DataGrid1.Visible = True
                Dim PageFrom As Integer
                ' For example, with 45 incidents on page index 2, PageFrom is 41. The page holds 5
                ' items, so the text reads "Displaying 41-45 Of 45".
                PageFrom = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
                Dim PageTo As Integer
                PageTo = PageFrom + DataGrid1.Items.Count - 1
                NumFoundLabel.Text = Application("Item")(Session("Language") & " Displaying") & " " & PageFrom & "-" & PageTo & " " & Application("Item")(Session("Language") & " Of") & " " & RowCount
                NumFoundLabel.ForeColor = Drawing.Color.White
            End If
            dsData.Dispose()
            objBizClass = Nothing
            ' **********************************************
        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Replaces every non-null value in each string column with its HTML-encoded form, changing the
    ''' table in place. For example, "&lt;b&gt;" becomes "&amp;lt;b&amp;gt;". ReadOnly is cleared
    ''' first because assigning to a read-only column throws. Nulls are skipped because CStr cannot
    ''' convert DBNull. Columns of other types, such as dates and numbers, are left unchanged.
    ''' </summary>
    Private Sub HtmlEncodeTextColumns(ByVal table As Data.DataTable)
        For Each column As Data.DataColumn In table.Columns
            If column.DataType Is GetType(String) Then
                column.ReadOnly = False
                For Each row As Data.DataRow In table.Rows
                    If Not row.IsNull(column) Then
                        row(column) = Server.HtmlEncode(CStr(row(column)))
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub LinkButton3_Click(sender As Object, e As EventArgs)
        ' Sets the StartNewIncident flag to "True" before moving to Incident.aspx.
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
    End Sub

    Private Sub LinkButton1_Click(sender As Object, e As EventArgs)
        ' Sets the Priority1Redirect flag to "True" before moving to Search.aspx. DataGrid1_Click
        ' removes this key when an incident row is opened.
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub LinkButton2_Click(sender As Object, e As EventArgs)
        ' Sets the OpenIncidentRedirect flag to "True" before moving to Search.aspx.
        ' DataGrid1_Click also clears this flag.
        Session.Remove("OpenIncidentRedirect")
        Session.Add("OpenIncidentRedirect", "True")
        Response.Redirect("Search.aspx")
    End Sub


    Private Sub ChangePassword_Click(sender As Object, e As EventArgs) Handles ChangePassword.Click
        Response.Redirect("ChangePassword.aspx")
    End Sub

    Private Sub AssetSearch_Click(sender As Object, e As EventArgs) Handles AssetSearch.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("AssetSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub


    Private Sub Asset_Click(sender As Object, e As EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("Asset.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Components_Click(sender As Object, e As EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("AssetComponents.aspx")

        Exit Sub
ErrorHandler:

    End Sub

    Private Sub Attributes_Click(sender As Object, e As EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If
        Response.Redirect("AssetAttributes.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Finances_Click(sender As Object, e As EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("AssetFinance.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Schedule_Click(sender As Object, e As EventArgs) Handles Schedule.Click

        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("AssetSchedule.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Associations_Click(sender As Object, e As EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("AssetAssociations.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(sender As Object, e As EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        Response.Redirect("AssetAttachments.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Audit_Click(sender As Object, e As EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If
        ' Redirecting to this same page makes a fresh request, so Page_Load runs with IsPostBack
        ' False and translates the labels again.
        Response.Redirect("AssetAudit.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub CreateNewAsset_Click(sender As Object, e As EventArgs) Handles CreateNewAsset.Click

        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        ' The asset lock keys are removed so that no current asset is carried over, and
        ' StartNewAsset and CreateNewAsset are set to "True" before the redirect to Asset.aspx.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")

        ' Binding to Nothing with page index 0 empties the grid. The pager and count labels are
        ' hidden along with it.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub CreateNewComponents_Click(sender As Object, e As EventArgs) Handles CreateNewComponents.Click

        If Session("Tracing") = "False" Then
        Else
            On Error GoTo ErrorHandler
        End If

        ' Drops the current asset's lock keys and sets StartNewComponent to "True" before moving
        ' to Component.aspx.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")

        Response.Redirect("Component.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub AssetConsole_Click(sender As Object, e As EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(sender As Object, e As EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Licenses_Click(sender As Object, e As EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub

    Protected Sub ShowAuditEntries_Click(sender As Object, e As EventArgs) Handles ShowAuditEntries.Click
        ' Stores audit mode in the session and rebinds right away. Later paging clicks also bind
        ' in this mode, because BindData reads the mode from the session.
        Session.Remove("AssetAuditShowInDatagrid")
        Session.Add("AssetAuditShowInDatagrid", "AuditEntries")
        BindData()
    End Sub

    Protected Sub ShowAssetIncidents_Click(sender As Object, e As EventArgs) Handles ShowAssetIncidents.Click
        ' Switches to incident mode. The page-index check inside BindData handles an index left
        ' over from a longer audit list.
        Session.Remove("AssetAuditShowInDatagrid")
        Session.Add("AssetAuditShowInDatagrid", "Incidents")
        BindData()
    End Sub
End Class
