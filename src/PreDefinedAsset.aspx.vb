Imports ADODB
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Lists the pre-defined asset templates in DataGrid1 and lets an admin delete one through a
''' two-step confirm. When an asset is locked, it also shows per-module record counts on the
''' navigation links. Most handlers start with the same guard: when Session("Tracing") is "False", a
''' runtime error jumps to the Err_Renamed label and the method ends quietly; otherwise the error
''' propagates.
''' </summary>
Public Class PreDefinedAsset
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the ASP.NET_SessionID item read from the request in Page_Load. DataGrid1_Click
    ''' compares it with Application("AssetSubmitterSessionID") so that the session that last
    ''' changed assets can skip the stale-results check.
    ''' </summary>
    Dim CurrentSession As String

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs its checks in a fixed order: contact logins leave, a missing LoggedIn key means the
    ''' session timed out, and StillLoggedIn and CheckPermissions must both pass. Only then are the
    ''' grid and the link counts built. Each failing check redirects, and Response.Redirect ends the
    ''' request, so the later steps never run for a rejected user.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '    Put user code to initialize the page here
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' Contact and LDAP-Contact logins never see this page; they are sent to whatever page
        ' Session("ConsolePage") names.
        If Session("LoginType") = "Contact" _
        Or Session("LoginType") = "LDAP-Contact" _
            Then Response.Redirect(Session("ConsolePage"))

        ErrorMessage.Text = ""

        CurrentSession = Request("ASP.NET_SessionID")

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If

        '--To see if user has permission to view this screen:
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Response.Redirect("Contact.aspx")
        End If

        ' Tooltips are set only on the first request; on postbacks the controls keep them through
        ' view state.
        If Not (Page.IsPostBack) Then LoadToolTips()

        ' Restores the grid page stored earlier, by paging or by clicking a row, before
        ' PopulateTable binds, so the bound page matches what the user last saw.
        If IsNothing(Session("PreDefinedAssetDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = CInt(Session("PreDefinedAssetDatagridPage"))
        End If


        PopulateTable()
        '----------Record when the search results were retrieved, so that out of date selections can be detected:
        If Not (Page.IsPostBack) Then
            Session.Remove("AssetSearchResultsTimestamp")
            Session.Add("AssetSearchResultsTimestamp", Now())
        End If

        If Not (Page.IsPostBack) Then SetLoginView()

        ' Holds a row index within the current grid page, set by the Delete column in
        ' DataGrid1_Click. The row is drawn white on grey and the Delete button is enabled so the
        ' confirm step can start.
        If IsNothing(Session("HighlightedPreDefinedAssetID")) = False Then
            DataGrid1.SelectedIndex = CInt(Session("HighlightedPreDefinedAssetID"))
            DataGrid1.SelectedItem.BackColor = Gray
            DataGrid1.SelectedItem.ForeColor = White
            DeletePreSavedCriteria.Enabled = True

        End If

        ' Runs before the count block below, so a link that has records gets its count written
        ' over the plain translated caption; swapping the order would erase the counts.
        If Session("Language") <> "English" And (Not Page.IsPostBack) Then
            Translate()
        End If

        ' Each lookup below asks the business object for rows tied to the locked asset. When at
        ' least one row comes back, the matching link turns bold dark blue and reads "count word",
        ' using the singular key for exactly one row. For example, 3 attribute rows with Language
        ' "English" give "3 " followed by Application("English Attributes"). With no rows, the
        ' link keeps its current text and style.
        If IsNothing(Session("RecordLockAssetID")) = False Then
            Dim MyPurchaseOrderDataSet As DataSet = New DataSet()

            ' Components are looked up by Session("CurrentAsset"), quoted with single quotes
            ' doubled, and only rows with ComponentID above zero count. The other lookups put
            ' RecordLockAssetID into the filter as a bare number.
            If IsNothing(Session("CurrentAsset")) = False Then
                Dim MyComponentDataSet As DataSet
                Dim ThisComponent0 As Object = CreateObject("BizClass.NET")
                ' Here EAGet on the BizClass.NET object is used as returning a DataSet, whereas
                ' BindData treats EAGet on EasyAccess.Biz as returning an ADODB recordset.
                MyComponentDataSet = ThisComponent0.EAGet("Component", _
                                           "ComponentID", _
                                           "ComponentAssetID = '" & Replace(CStr(Session("CurrentAsset")), "'", "''") & "' and ComponentID > 0", _
                                           999, "ComponentID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
                If MyComponentDataSet.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = System.Drawing.Color.DarkBlue
                    Components.Font.Bold = True
                    If MyComponentDataSet.Tables(0).Rows.Count = 1 Then
                        Components.Text = MyComponentDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Component")
                    Else
                        Components.Text = MyComponentDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Components")
                    End If
                End If
                MyComponentDataSet.Dispose()
                ThisComponent0 = Nothing
            End If

            Dim ThisAsset1 As Object = CreateObject("BizClass.NET")

            'Licenses:
            Dim MyIndividualLicenseDataSet As DataSet
            MyIndividualLicenseDataSet = ThisAsset1.EAGet("IndividualLicense", _
                                           "IndividualLicenseID", _
                                           "AssetID = " & Session("RecordLockAssetID"), _
                                           999, "IndividualLicenseID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyIndividualLicenseDataSet.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = System.Drawing.Color.DarkBlue
                Licenses.Font.Bold = True
                If MyIndividualLicenseDataSet.Tables(0).Rows.Count = 1 Then
                    Licenses.Text = MyIndividualLicenseDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License")
                Else
                    Licenses.Text = MyIndividualLicenseDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
                End If
            End If
            MyIndividualLicenseDataSet.Dispose()
            ThisAsset1 = Nothing

            'Attributes:
            Dim ThisAsset As Object = CreateObject("BizClass.NET")
            Dim MyAttributeDataSet As DataSet
            MyAttributeDataSet = ThisAsset.EAGet("Attribute", _
                                           "AttributeID", _
                                           "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), _
                                           999, "AttributeID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyAttributeDataSet.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = System.Drawing.Color.DarkBlue
                Attributes.Font.Bold = True
                If MyAttributeDataSet.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = MyAttributeDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute")

                Else
                    Attributes.Text = MyAttributeDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
                End If
            End If
            MyAttributeDataSet.Dispose()
            ThisAsset = Nothing

            'Finances:
            Dim MyFinancesDataSet As DataSet
            ThisAsset = CreateObject("BizClass.NET")
            MyFinancesDataSet = ThisAsset.EAGet("Finance", _
                                           "FinanceID", _
                                           "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), _
                                           999, "FinanceID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyFinancesDataSet.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = System.Drawing.Color.DarkBlue
                Finances.Font.Bold = True
                If MyFinancesDataSet.Tables(0).Rows.Count = 1 Then
                    Finances.Text = MyFinancesDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
                Else
                    Finances.Text = MyFinancesDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
                End If
            End If
            MyFinancesDataSet.Dispose()
            ThisAsset = Nothing

            'Schedules:
            Dim MyScheduleDataSet As DataSet
            ThisAsset = CreateObject("BizClass.NET")
            MyScheduleDataSet = ThisAsset.EAGet("Schedule", _
                                           "ScheduleID", _
                                           "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), _
                                           999, "ScheduleID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyScheduleDataSet.Tables(0).Rows.Count > 0 Then

                Schedule.ForeColor = System.Drawing.Color.DarkBlue
                Schedule.Font.Bold = True
                If MyScheduleDataSet.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = MyScheduleDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule")
                Else
                    Schedule.Text = MyScheduleDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")

                End If
            End If
            MyScheduleDataSet.Dispose()
            ThisAsset = Nothing

            'Associations:
            Dim MyAssociationDataSet As DataSet
            ThisAsset = CreateObject("BizClass.NET")
            ' An association counts whether the asset is on either end, so the filter ORs the
            ' owning side with the associated side.
            MyAssociationDataSet = ThisAsset.EAGet("Association", _
                                           "AssociationID", _
                                           "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", _
                                           999, "AssociationID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyAssociationDataSet.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = System.Drawing.Color.DarkBlue
                Associations.Font.Bold = True
                If MyAssociationDataSet.Tables(0).Rows.Count = 1 Then
                    Associations.Text = MyAssociationDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")

                Else
                    Associations.Text = MyAssociationDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            MyAssociationDataSet.Dispose()
            ThisAsset = Nothing

            'Attachments:
            Dim MyAttachmentDataSet As DataSet
            ThisAsset = CreateObject("BizClass.NET")
            MyAttachmentDataSet = ThisAsset.EAGet("Attachments", _
                                           "AttachmentID", _
                                           "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), _
                                           999, "AttachmentID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyAttachmentDataSet.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = System.Drawing.Color.DarkBlue
                Attachments.Font.Bold = True
                If MyAttachmentDataSet.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = MyAttachmentDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = MyAttachmentDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            MyAttachmentDataSet.Dispose()
            ThisAsset = Nothing

            'Audits:
            Dim MyAuditDataSet As DataSet
            ThisAsset = CreateObject("BizClass.NET")
            ' Audit rows are matched on a column named ID rather than EAModuleID.
            MyAuditDataSet = ThisAsset.EAGet("Audit", _
                                           "AuditID", _
                                           "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), _
                                           999, "AuditID Desc", _
                                           Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyAuditDataSet.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = System.Drawing.Color.DarkBlue
                Audit.Font.Bold = True
                If MyAuditDataSet.Tables(0).Rows.Count = 1 Then
                    Audit.Text = MyAuditDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
                Else
                    Audit.Text = MyAuditDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
                End If
            End If
            MyAuditDataSet.Dispose()
            ThisAsset = Nothing
        End If

        ' This is the normal exit; the label below is reached only through the error guard, where
        ' the method simply ends.
        Exit Sub
Err_Renamed:

    End Sub

    ''' <summary>
    ''' Replaces each caption with the Application entry keyed by the language name plus the English
    ''' caption; under Language "German", for example, the search button reads key "German Search".
    ''' Page_Load calls this only for non-English first requests.
    ''' </summary>
    Private Sub Translate()
        QuickSearchLabel.Text = Application.Item(Session("Language") & " Asset Search")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Asset.Text = Application.Item(Session("Language") & " Asset")
        Components.Text = Application.Item(Session("Language") & " Components")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
    End Sub


    ''' <summary>
    ''' Tooltips exist only in English; for any other language they are left unset.
    ''' </summary>
    Private Sub LoadToolTips()
        If (Session("Language") = "English") Then
            SearchButton.ToolTip = "Current Page - Search Assets"
            Attachments.ToolTip = "Click here to view Attachments"
            Asset.ToolTip = "Click here to manage Assets"
            Components.ToolTip = "Click here to mange Components"
            Attributes.ToolTip = "Click here to manage Attributes"
            Finances.ToolTip = "Click here to manage Finances"
            Schedule.ToolTip = "Click here to manage Schedules"
            Associations.ToolTip = "Click here to manage Associations"
            Audit.ToolTip = "Click here to view Audit History"
            ClearButton.ToolTip = "Click here to clear to refresh the page."
            DataGrid1.ToolTip = "Click on a Pre-Defined Template to create an Asset."
        End If
    End Sub

    ''' <summary>
    ''' Rechecks Read permission. If it is missing, writes a client-side VBScript message box into
    ''' ErrorMessage instead of binding. Otherwise it maps gbl_SortByOrder from "Ascending" or
    ''' "Descending" to "Asc" or "Desc", leaves any other value as is, and calls BindData.
    ''' </summary>
    Public Sub PopulateTable()

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have Asset Read Permission. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Session("gbl_SortByOrder") = "Ascending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")
        End If

        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If

        BindData()

        GoTo Exit_Renamed

Err_Renamed:
Exit_Renamed:
    End Sub
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        GoneOut()

        Response.Redirect("Asset.aspx")

Exit_Renamed:

Err_Renamed:
    End Sub
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        GoneOut()

        Response.Redirect("AssetAttachments.aspx")


        Exit Sub

Err_Renamed:
    End Sub
    Private Sub Inventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("AssetAttributes.aspx")
        Exit Sub

Err_Renamed:
    End Sub
    ''' <summary>
    ''' Drops the locked template ID, the highlight and the stored page, then redirects to this
    ''' page. The next load is therefore a first request: the grid is on page 0, no row is
    ''' highlighted, and the results timestamp is fresh.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        Session.Remove("RecordLockPreDefinedAssetID")
        Session.Remove("HighlightedPreDefinedAssetID")
        Session.Remove("PreDefinedAssetDatagridPage")

        DataGrid1.CurrentPageIndex = 0

        Yes.Enabled = False
        No.Enabled = False
        DeletePreSavedCriteria.Enabled = False

        Response.Redirect("PreDefinedAsset.aspx")
    End Sub

    ''' <summary>
    ''' Asks EasyAccess.biz whether AgentID holds PermissionType on EAModule. For LDAP logins, the
    ''' ID argument is replaced by the login type string itself, so the check is made against that
    ''' shared name rather than the individual ID. If the call fails with tracing off, the function
    ''' returns its default False, so callers treat an error as no permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("LoginType") = "LDAP-Agent" Then AgentID = "LDAP-Agent"
        If Session("LoginType") = "LDAP-Contact" Then AgentID = "LDAP-Contact"

        Dim ThisCheckPermissions As Object
        ThisCheckPermissions = CreateObject("EasyAccess.biz")
        CheckPermissions = ThisCheckPermissions.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        ThisCheckPermissions = Nothing

Exit_Renamed:
        Exit Function

Err_Renamed:
    End Function
    ''' <summary>
    ''' Called once per first request. Enables all module links, Licenses included, only while
    ''' Session("RecordLockAssetID") is set, and disables all of them when it is absent.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("LoginType") = "Contact" Then

        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            SearchButton.Enabled = False
        End If

        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Asset.Enabled = False
            Attributes.Enabled = False
        End If

        If Session("RecordLockAssetID") Is Nothing Then
            Components.Enabled = False
            Attributes.Enabled = False
            Finances.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            Attachments.Enabled = False
            Audit.Enabled = False
            Asset.Enabled = False
            Licenses.Enabled = False
        Else
            Components.Enabled = True
            Attributes.Enabled = True
            Finances.Enabled = True
            Schedule.Enabled = True
            Associations.Enabled = True
            Attachments.Enabled = True
            Audit.Enabled = True
            Asset.Enabled = True
            Licenses.Enabled = True
        End If
Exit_Renamed:
        Exit Function

Err_Renamed:
    End Function

    ''' <summary>
    ''' Clicking the same sort column again flips PreDefinedAssetSortOrder: "Desc" becomes "Asc",
    ''' and anything else, including unset, becomes "Desc". Clicking a new column leaves the order
    ''' unchanged. The column name is then stored with a column number from 0 for Asset to 4 for
    ''' Status; any other name leaves the number unset. Example: Status clicked twice from a blank
    ''' order ends with number 4 and order "Desc".
    ''' </summary>
    Public Sub SortResults(ByVal sender As Object, ByVal e As DataGridSortCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        If Session("PreDefinedAssetSortColumn") = e.SortExpression Then
            If Session("PreDefinedAssetSortOrder") = "Desc" Then
                Session.Remove("PreDefinedAssetSortOrder")
                Session.Add("PreDefinedAssetSortOrder", "Asc")
            Else
                Session.Remove("PreDefinedAssetSortOrder")
                Session.Add("PreDefinedAssetSortOrder", "Desc")
            End If
        End If
        Session.Remove("PreDefinedAssetSortColumn")
        Session.Add("PreDefinedAssetSortColumn", e.SortExpression)
        Session.Remove("PreDefinedAssetSortColumnNumber")
        If Session("PreDefinedAssetSortColumn") = "Asset" Then Session.Add("PreDefinedAssetSortColumnNumber", 0)
        If Session("PreDefinedAssetSortColumn") = "AssetName" Then Session.Add("PreDefinedAssetSortColumnNumber", 1)
        If Session("PreDefinedAssetSortColumn") = "Owner" Then Session.Add("PreDefinedAssetSortColumnNumber", 2)
        If Session("PreDefinedAssetSortColumn") = "Location" Then Session.Add("PreDefinedAssetSortColumnNumber", 3)
        If Session("PreDefinedAssetSortColumn") = "Status" Then Session.Add("PreDefinedAssetSortColumnNumber", 4)

        BindData()

        GoTo Exit_Renamed

Err_Renamed:
Exit_Renamed:
    End Sub
    ''' <summary>
    ''' Stores the new page index so Page_Load restores it on later requests. It clears the
    ''' highlight and the Yes/No state because the stored row index points into the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        Session.Remove("PreDefinedAssetDatagridPage")
        Session.Add("PreDefinedAssetDatagridPage", CInt(DataGrid1.CurrentPageIndex))

        Session.Remove("HighlightedPreDefinedAssetID")

        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")

        Yes.Enabled = False
        No.Enabled = False
        DeletePreSavedCriteria.Enabled = False

        BindData()

    End Sub

    ''' <summary>
    ''' Handles both commands the grid raises. Every data column uses AssetID_Click, so a click on
    ''' any cell of a row opens that template; only the admin Delete column raises Delete_Click.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Dim DBTimeStamp As Date
        DBTimeStamp = Application("AssetDBTimestamp")

        'If they clicked an entry to go to: 
        If e.CommandName = "AssetID_Click" Then
            ' A negative DateDiff means the list was fetched before the last asset change; results
            ' stamped 5 seconds before Application("AssetDBTimestamp") give -5. Unless this
            ' session made that change, the grid is rebound, the stamp renewed and the user asked
            ' to choose again, because row indexes may now point at other templates.
            If DateDiff(DateInterval.Second, DBTimeStamp, Session("AssetSearchResultsTimestamp")) < 0 Then
                If CurrentSession.Equals(Application("AssetSubmitterSessionID")) = False Then
                    BindData()
                    Session.Remove("AssetSearchResultsTimestamp")
                    Session.Add("AssetSearchResultsTimestamp", Now())
                    NumFoundLabel.Text = "Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry."
                    Exit Sub
                End If
            End If
                Dim MyAsset As bizClass
                Dim AssetID As String
                ' DataKeys is indexed by the row's position on the current page and yields that
                ' template's AssetID as a string.
                AssetID = CType(DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer)), String)

                MyAsset = New bizClass
                MyAsset.ClearAssetDirtyData()
                MyAsset = Nothing

                ' The redirect carries no data, so Asset.aspx receives everything through session:
                ' the row index, the ID to try to lock, the current page and the PreDefinedAsset
                ' flag.
                Session.Remove("HighlightedAssetID")
                Session.Add("HighlightedAssetID", e.Item.ItemIndex)

                Session.Remove("RecordLockAssetIDTryAndGetLock")
                Session.Add("RecordLockAssetIDTryAndGetLock", AssetID)
                Session.Remove("PreDefinedAssetDatagridPage")
                Session.Add("PreDefinedAssetDatagridPage", DataGrid1.CurrentPageIndex)
                Session.Remove("PreDefinedAsset") 'We're clicking on the attributes inherited from an Asset noted by a Predefined Asset template.
                Session.Add("PreDefinedAsset", True) 'We're clicking on the attributes inherited from an Asset noted by a Predefined Asset template.

                Response.Redirect("Asset.aspx")
        End If

        ' Delete only selects the row: the index and ID are stored and the page reloads, where
        ' Page_Load highlights the row and enables the Delete button. Nothing is removed until Yes
        ' is pressed.
        If e.CommandName = "Delete_Click" Then 'If they clicked Delete next to a Pre-Defined Asset.

            Dim DeleteAssetID As String
            DeleteAssetID = CType(DataGrid1.DataKeys(CType(e.Item.ItemIndex, Integer)), String)

            Session.Remove("HighlightedPreDefinedAssetID")
            Session.Add("HighlightedPreDefinedAssetID", e.Item.ItemIndex) 'Tells the page to highlight this row of DataGrid1.
            Session.Remove("RecordLockPreDefinedAssetID")
            Session.Add("RecordLockPreDefinedAssetID", DeleteAssetID)
            Session.Remove("PreDefinedAssetIDPageIndex")
            Session.Add("PreDefinedAssetIDPageIndex", DataGrid1.CurrentPageIndex)

            Response.Redirect("PreDefinedAsset.aspx")

        End If
Exit_Renamed:
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Fetches the templates through EasyAccess.Biz as an ADODB recordset, copies it into a DataSet
    ''' with OleDbDataAdapter.Fill, rebuilds the grid columns and binds. The columns are added in
    ''' code, so they are cleared first on every call; without that, each call would append another
    ''' full set.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Dim MyAssetRecordset As New ADODB.Recordset
        ' Templates are the rows with negative AssetIDs, so only IDs below zero are listed.
        Dim SearchCriteriaString As String = "AssetID < 0" 'A PreDefined asset is a template, not an actual asset.
        Dim MaxRows As Object = Session("MaxRows")
        Dim SortColumn As Object = Session("gbl_SortByField")
        Dim SortOrder As Object = Session("gbl_SortByOrder")

        Dim ThisAsset As Object = CreateObject("EasyAccess.Biz")

        ' The literal 'Delete' as C1 gives every row a fixed caption for the admin Delete column.
        ' The row limit passed is Session("MaxRows").
        MyAssetRecordset = ThisAsset.EAGet("Asset", _
            "AssetID, AssetName, Owner, Status, PartNumber, Tier1, Tier2, Tier3, Tier4, 'Delete' as C1", SearchCriteriaString, MaxRows, "AssetName Asc", _
            Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim NumRecords, NumFound As Object
        ' RecordCount is the total fetched and feeds the "Displaying" label, while Items.Count
        ' later covers only the rows on the current page.
        NumRecords = MyAssetRecordset.RecordCount
        MyAssetRecordset.Sort = "AssetName Asc"

        Dim MyAdapter As OleDbDataAdapter
        Dim MyDataSet As DataSet
        MyAdapter = New OleDbDataAdapter
        MyDataSet = New DataSet
        MyAdapter.Fill(MyDataSet, MyAssetRecordset, "Results")

        DataGrid1.Columns.Clear()
        ' Headers come from the language table, for example key "English Asset Name", and every
        ' data column raises AssetID_Click.
        Dim MyAsset As ButtonColumn
        MyAsset = New ButtonColumn
        MyAsset.HeaderText = Application.Item(Session("Language") & " Asset Name")
        MyAsset.DataTextField = "AssetName"
        MyAsset.CommandName = "AssetID_Click"

        MyAsset.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyAsset)

        Dim MyTier1 As ButtonColumn
        MyTier1 = New ButtonColumn
        MyTier1.HeaderText = Application.Item(Session("Language") & " Tier1")
        MyTier1.DataTextField = "Tier1"
        MyTier1.CommandName = "AssetID_Click"
        MyTier1.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyTier1)

        Dim MyTier2 As ButtonColumn
        MyTier2 = New ButtonColumn
        MyTier2.HeaderText = Application.Item(Session("Language") & " Tier2")
        MyTier2.DataTextField = "Tier2"
        MyTier2.CommandName = "AssetID_Click"
        MyTier2.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyTier2)

        Dim MyTier3 As ButtonColumn
        MyTier3 = New ButtonColumn
        MyTier3.HeaderText = Application.Item(Session("Language") & " Tier3")
        MyTier3.DataTextField = "Tier3"
        MyTier3.CommandName = "AssetID_Click"
        MyTier3.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyTier3)

        Dim MyTier4 As ButtonColumn
        MyTier4 = New ButtonColumn
        MyTier4.HeaderText = Application.Item(Session("Language") & " Tier4")
        MyTier4.DataTextField = "Tier4"
        MyTier4.CommandName = "AssetID_Click"
        MyTier4.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyTier4)

        Dim MyPartNumber As ButtonColumn
        MyPartNumber = New ButtonColumn
        MyPartNumber.HeaderText = Application.Item(Session("Language") & " Part Number")
        MyPartNumber.DataTextField = "PartNumber"
        MyPartNumber.CommandName = "AssetID_Click"
        MyPartNumber.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyPartNumber)

        Dim MyStatus As ButtonColumn
        MyStatus = New ButtonColumn
        MyStatus.HeaderText = Application.Item(Session("Language") & " Status")
        MyStatus.DataTextField = "Status"
        MyStatus.CommandName = "AssetID_Click"
        MyStatus.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(MyStatus)

        ' Only sessions with IsAdmin True get the Delete column, so only they can raise
        ' Delete_Click.
        If Session("IsAdmin") = True Then
            Dim MyCommandColumn As ButtonColumn
            MyCommandColumn = New ButtonColumn
            MyCommandColumn.HeaderText = Application.Item(Session("Language") & " Delete?")
            MyCommandColumn.DataTextField = "C1"
            MyCommandColumn.CommandName = "Delete_Click"
            MyCommandColumn.ItemStyle.ForeColor = Color.Blue
            DataGrid1.Columns.Add(MyCommandColumn)
        End If

        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()

        ' With no rows, the grid and page label are hidden. The "No Search Results" text is shown
        ' unless the saved search criteria begin with "1=2", in which case the label is left
        ' blank.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            If Left(Session("gbl_SearchCriteriaString"), 3) = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = White
            End If
        Else
            ' The page index is zero-based, so index 2 of 5 pages reads "Viewing Page 3 Of 5".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = White

            DataGrid1.Visible = True
            Dim FirstRecord As Integer
            Dim lastRecord As Integer

            ' Counts 20 rows per page. Page index 2 gives a first record of 3*20-19 = 41, and 15
            ' rows on that page give a last record of 41+15-1 = 55, shown as "Displaying 41-55 Of"
            ' followed by the total.
            FirstRecord = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            lastRecord = (FirstRecord + DataGrid1.Items.Count) - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRecord & "-" & lastRecord & " " & Application.Item(Session("Language") & " Of") & " " & NumRecords
            NumFoundLabel.ForeColor = White
        End If

        '-----------release the adapter and the business object: 
        MyAdapter.Dispose()
        ThisAsset = Nothing

        ' Reapplies the page stored in session after binding, so the grid keeps the user's page
        ' for the rest of this request.
        If IsNothing(Session("PreDefinedAssetDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = CInt(Session("PreDefinedAssetDatagridPage"))
        End If
Exit_Renamed:

        Exit Sub

Err_Renamed:

    End Sub

    Public Sub GoneOut()
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

Exit_Renamed:

Err_Renamed:
    End Sub
    ''' <summary>
    ''' Clears asset dirty data before abandoning the session, then returns to the login page.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        ClearDirtyData()

        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub

Err_Renamed:
    End Sub

    ''' <summary>
    ''' Looks up the Agents row by LoginID with single quotes doubled, and falls back to the
    ''' LDAPLogin table when there is none. No row in either table gives False, and Status "Logged
    ''' Out" gives False, which catches a logout from another window. A null Status means False for
    ''' an agent but True for an LDAP login. An error with tracing off returns False, and Page_Load
    ''' then sends the user to the login page.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Dim AgentID As String = Replace(Session("LoginID"), "'", "''")
        Dim ThisAgent As Object
        ThisAgent = CreateObject("EasyAccess.biz")
        Dim AgentRecordset As ADODB.Recordset = CType(ThisAgent.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", _
            Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)

        '-------------Verify there is one AgentRecord:
        If AgentRecordset.EOF Then
            ' No agent row was found: start from False and retry against the LDAPLogin table.
            StillLoggedIn = False
            ' The agent recordset is closed here because the variable is reused for the LDAP
            ' query; the close at the end of the method then applies to that second recordset.
            AgentRecordset.Close()
            ThisAgent = Nothing

            ThisAgent = CreateObject("EasyAccess.biz")
            AgentRecordset = CType(ThisAgent.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", _
                    Session("LoginType"), Session("LoginID"), Session.SessionID), ADODB.Recordset)

            '-------------Verify there is one LDAP Login Record:
            If AgentRecordset.EOF Then
                StillLoggedIn = False
            Else
                '-------------Verify that they are still logged in - did not log out from another window:
                If Not IsDBNull(AgentRecordset.Fields("Status").Value) AndAlso AgentRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else      '------------We have an AgentID.
            AgentRecordset.MoveFirst()
            If IsDBNull(AgentRecordset.Fields("Status").Value) = True Then
                StillLoggedIn = False
            Else
                '-------------Verify that they are still logged in - did not log out from another window:
                If AgentRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If

        AgentRecordset.Close()
        ThisAgent = Nothing

Exit_Renamed:
        Exit Function

Err_Renamed:
    End Function

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("ChangePassword.aspx")



Exit_Renamed:

        Exit Sub

Err_Renamed:

    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("ChangeProfile.aspx")

        Exit Sub

Err_Renamed:

    End Sub
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Session.Remove("OpenAssetRedirect")
        Session.Add("OpenAssetRedirect", "True")
        Response.Redirect("Search.aspx")


        Exit Sub

Err_Renamed:

    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        SaveDirtyData()

        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")

    End Sub
    Private Sub StartNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        Response.Redirect("Asset.aspx")


Err_Renamed:

Exit_Renamed:
    End Sub
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("AssetComponents.aspx")


Exit_Renamed:

Err_Renamed:
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("AssetAssociations.aspx")


Exit_Renamed:

Err_Renamed:
    End Sub

    ''' <summary>
    ''' Returns to the page named by Session("ConsolePage"), the same target Page_Load uses for
    ''' contact logins.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect(Session("ConsolePage"))

Exit_Renamed:

Err_Renamed:
    End Sub

    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

Exit_Renamed:

Err_Renamed:
    End Sub

    ''' <summary>
    ''' Calls bizClass.ClearAssetDirtyData; Logout_Click and CreateNewAsset_Click call this before
    ''' leaving the page.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Dim ThisAsset As New bizClass
        ThisAsset.ClearAssetDirtyData()
        ThisAsset = Nothing

Exit_Renamed:

Err_Renamed:
    End Sub


    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ClearDirtyData()

        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")


Exit_Renamed:

Err_Renamed:

    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("AssetSchedule.aspx")


Exit_Renamed:

Err_Renamed:

    End Sub
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("AssetAttributes.aspx")


Exit_Renamed:

Err_Renamed:

    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("AssetFinance.aspx")


Exit_Renamed:

Err_Renamed:

    End Sub
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()


        Response.Redirect("AssetAudit.aspx")


Exit_Renamed:

Err_Renamed:

    End Sub
    ''' <summary>
    ''' Clears dirty data and drops any locked or pending asset and highlighted component. It sets
    ''' the StartNewAsset and CreateNewAsset flags for Asset.aspx to read and empties the grid and
    ''' labels before redirecting.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click

        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        ClearDirtyData()

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        'My Asset Data Grid reset:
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


Exit_Renamed:

Err_Renamed:

    End Sub
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click

        Response.Redirect("AssetConsole.aspx")

    End Sub
    ''' <summary>
    ''' Second step of delete: removes the Asset row whose AssetID is RecordLockPreDefinedAssetID,
    ''' which only the Delete column sets. It then resets the buttons and selection, stores page 0
    ''' and reloads the page.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        Dim Results As String
        Dim ThisAsset As Object
        Dim MyAssetRecordset As New ADODB.Recordset

        ThisAsset = CreateObject("EasyAccess.Biz")

        Results = ThisAsset.EADelete("Asset", "AssetID = " & Session("RecordLockPreDefinedAssetID"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        ThisAsset = Nothing

        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("RecordLockPreDefinedAssetID")
        Session.Remove("HighlightedPreDefinedAssetID")
        Session.Remove("PreDefinedAssetDatagridPage")
        Session.Add("PreDefinedAssetDatagridPage", 0)
        DataGrid1.CurrentPageIndex = 0
        Response.Redirect("PreDefinedAsset.aspx")

Exit_Renamed:

Err_Renamed:
    End Sub
    ''' <summary>
    ''' Cancels the confirm: Delete gets back its normal caption and Yes and No are disabled again,
    ''' while the highlighted row stays selected.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        DeletePreSavedCriteria.Enabled = True
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Delete")
        Yes.Enabled = False
        No.Enabled = False
    End Sub
    ''' <summary>
    ''' First step of delete: the Delete button disables itself and shows "Are you sure?" while Yes
    ''' and No are enabled. Page_Load enables it once a row is highlighted.
    ''' </summary>
    Private Sub DeletePreSavedCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeletePreSavedCriteria.Click

        DeletePreSavedCriteria.Enabled = False
        DeletePreSavedCriteria.Text = Application.Item(Session("Language") & " Are you sure?")
        Yes.Enabled = True
        No.Enabled = True

    End Sub
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("AssetSearch.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Licenses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub
End Class
