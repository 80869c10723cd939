Imports System.Drawing
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class AssetComponents
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs in a fixed order: a contact login is sent away first, then the locale is applied, then
    ''' login and permission checks, then the grid mode is read from session and the grid is bound,
    ''' then the stored highlight is restored, and last each tab caption gets a record count.
    ''' Response.Redirect ends the current request, so once one of these checks redirects, the steps
    ''' below it do not run.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As Recordset
        Dim MyDataSet As Data.DataSet

        Dim AssetIDString As String
        ' Under the "False" tracing setting, any runtime error jumps to the empty ErrorHandler
        ' label at the end, and the page renders with whatever was set before the error. With any
        ' other value, errors are not trapped and propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If


        ' Contact and LDAP-Contact logins never see this page; they go back to the console page
        ' stored in their session.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage")) 'redirect them to their default console page
        End If

        ErrorMessage.Text = ""

        ' Only a stored, nonzero locale ID is applied to Session.LCID. A missing key or 0 leaves
        ' the server's default date and number formats in place.
        If IsNothing(Session("LCID")) = False Then
            If Session("LCID") <> 0 Then
                Session.LCID = (Session("LCID")) 'set the Localeid of the page to what is in session so correct date / currency formats can be used
            End If
        End If
        ' A missing LoggedIn key means there is no logged-in session on this request, so the login
        ' page is told that the session timed out.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        ' StillLoggedIn returns False when the login has no matching record or its status says it
        ' is logged out. It also returns False if it hits a trapped error, because the Boolean
        ' result is then never assigned.
        If StillLoggedIn() = False Then
            Response.Redirect("Login.aspx")
        End If
        ' Single quotes in the login ID are doubled before it is passed on. A trapped error inside
        ' CheckPermissions also yields False, so it sends the user to Contact.aspx as well.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Response.Redirect("Contact.aspx")
        End If
        If StillLoggedIn() = False And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If
        ' Tooltips and translated captions are set only on the first GET. On postbacks, the
        ' control text set here is carried in view state.
        If Page.IsPostBack = False Then
            LoadToolTips()
        End If
        ' Non-English users get every caption from the Application store through Translate.
        ' English users keep the captions from the page markup.
        If Session("Language") <> "English" And Page.IsPostBack = False Then
            Translate()
        End If
        ' AssetIDString is compared only with Session("AssetID"), which SaveDirtyData writes when
        ' the user leaves for a sibling page. An empty string stands for "no locked asset".
        If IsNothing(Session("RecordLockAssetID")) = False Then
            AssetIDString = Session("RecordLockAssetID")
        Else
            AssetIDString = ""
        End If
        SetLoginView()
        ' The Components tab is the page being shown, so its link is disabled here. Its text is
        ' still set to a count further down.
        Components.Enabled = False
        If Page.IsPostBack = False Then
            ' Dirty data is restored only on a fresh load, and only when the asset saved on
            ' leaving is the asset that is locked now. This stops values left over from another
            ' asset from being applied.
            If IsNothing(Session("AssetID")) = False And Session("AssetID") = AssetIDString Then 'if the dirty data is for this asset then
                RestoreDirtyData()
            End If
        End If

        ' This default filter quotes the locked asset ID as a string for ComponentAssetID.
        ' BindData replaces the stored criteria in every mode except Available Licenses.
        If IsNothing(Session("ComponentSearchCriteria")) = True Then
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '" & Replace(Session("RecordLockAssetID"), "'", "''") & "'")
        End If
        If IsNothing(Session("CurrentAsset")) = False Then
            AssetComponentsLabel.Text = "Components for Asset " & Session("CurrentAsset")
        End If

        ' Four mode strings are used throughout the page: "Assets Components", "Available
        ' Components", "Assets Licenses" and "Available Licenses". When no mode is stored, the
        ' page falls back to the asset's own components.
        If IsNothing(Session("ShowInAssetComponentDataGrid")) = True Then
            Session.Add("ShowInAssetComponentDataGrid", "Assets Components")
        End If
        ' Available components are those with no owning asset, meaning ComponentAssetID is empty
        ' or null, so the asset filter is swapped out for that test.
        If Session("ShowInAssetComponentDataGrid") = "Available Components" Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '' or ComponentAssetID is Null")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Components")
        End If
        ' License modes reuse the component buttons and only change their captions, so the same
        ' Add, Remove and Yes handlers serve both lists.
        If Session("ShowInAssetComponentDataGrid") = "Available Licenses" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove License")
            AddComponent.Text = Application.Item(Session("Language") & " Add License")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Licenses")
        End If
        If Session("ShowInAssetComponentDataGrid") = "Assets Licenses" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove License")
            AddComponent.Text = Application.Item(Session("Language") & " Add License")
        End If

        If Session("ShowInAssetComponentDataGrid") = "Available Components" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
            AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        End If
        If Session("ShowInAssetComponentDataGrid") = "Assets Components" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
            AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        End If
        ' The page index must be set before BindData, because DataBind renders the page that
        ' CurrentPageIndex names. BindData itself forces it back to 0 when there are fewer than 20
        ' rows.
        If IsNothing(Session("AssetComponentsPageIndex")) = False Then
            DataGrid1.CurrentPageIndex = Session("AssetComponentsPageIndex")
        End If
        BindData()
        ' HighlightedAssetComponentID holds the row position within the current grid page (the
        ' ItemIndex from a click), not a database key. The selection therefore has to be reapplied
        ' after BindData has recreated the rows.
        If IsNothing(Session("HighlightedAssetComponentID")) = False Then
            DataGrid1.SelectedIndex = Session("HighlightedAssetComponentID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
            ' Add is offered only while a row is highlighted. The record it acts on was stored in
            ' AssetHighlightedComponentID by the row's action click.
            AddComponent.Enabled = True
        Else
            AddComponent.Enabled = False
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' setup component tab
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If IsNothing(Session("RecordLockAssetID")) = False Then 'If they just opened asset this won't be set.
            ' Each block below counts one related table for this asset through EAGet and only
            ' styles the tab when at least one row comes back. For example, 1 license row gives "1
            ' " plus the "<Language> License" caption, and 3 rows give "3 " plus "<Language>
            ' Licenses". With zero rows, the tab keeps its existing text and style.
            MyDataSet = New Data.DataSet
            ' The component count filters on CurrentAsset as a quoted string, and skips rows whose
            ' ComponentID is not above 0. Its "Component"/"Components" suffix is a literal English
            ' word, not an Application lookup.
            If IsNothing(Session("CurrentAsset")) = False Then 'If they just created a component and saved it, this won't be set yet
                Dim objContact As Object
                objContact = CreateObject("BizClass.NET")
                ' The same EAGet call shape is used everywhere in this file: a table name, a
                ' column list, a filter, a numeric cap (999 here) and a sort, followed by the
                ' caller's login type, login ID and session ID.
                MyDataSet = objContact.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
                If MyDataSet.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = Color.DarkBlue
                    Components.Font.Bold = True
                    If MyDataSet.Tables(0).Rows.Count = 1 Then
                        Components.Text = MyDataSet.Tables(0).Rows.Count & " Component"
                    Else
                        Components.Text = MyDataSet.Tables(0).Rows.Count & " Components"
                    End If
                End If
                ' The dataset is disposed and the late-bound object reference is dropped before
                ' the next tab. Each tab creates its own BizClass.NET object for its query.
                MyDataSet.Dispose()
                objContact = Nothing
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup licenses tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objIndividualLicense As Object
            objIndividualLicense = CreateObject("BizClass.NET")
            ' Licenses are matched on AssetID with the locked asset ID inserted unquoted. The
            ' component list above matches on a quoted CurrentAsset instead.
            MyDataSet = objIndividualLicense.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & Session("RecordLockAssetID"), 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = Color.DarkBlue
                Licenses.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Licenses.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " License")
                Else
                    Licenses.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Licenses")
                End If
            End If
            MyDataSet.Dispose()
            objIndividualLicense = Nothing


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup attributes tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objAttribute As Object
            objAttribute = CreateObject("BizClass.NET")
            ' Attributes, finances, schedules and attachments are all linked to their owner by the
            ' pair EAModule = 'Asset' and EAModuleID = asset ID.
            MyDataSet = objAttribute.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attribute")
                Else
                    Attributes.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attributes")
                End If
            End If
            MyDataSet.Dispose()
            objAttribute = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup finances tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objFinance As Object
            objFinance = CreateObject("BizClass.NET")
            MyDataSet = objFinance.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = Color.DarkBlue
                Finances.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Finances.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finance")
                Else
                    Finances.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Finances")
                End If
            End If
            MyDataSet.Dispose()
            objFinance = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup schedule tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objSchedule As Object
            objSchedule = CreateObject("BizClass.NET")
            MyDataSet = objSchedule.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Color.DarkBlue
                Schedule.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedule")
                Else
                    Schedule.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Schedules")
                End If
            End If
            MyDataSet.Dispose()
            objSchedule = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup association tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objAssociation As Object
            objAssociation = CreateObject("BizClass.NET")
            ' An association is counted whether this asset is the source side or the associated
            ' side. For example, one association this asset made plus one that points at it gives
            ' "2" and the plural caption.
            MyDataSet = objAssociation.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID") & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & Session("RecordLockAssetID") & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Associations.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If
            MyDataSet.Dispose()
            objAssociation = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup attachments tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objAttachments As Object
            objAttachments = CreateObject("BizClass.NET")
            MyDataSet = objAttachments.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & Session("RecordLockAssetID"), 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If
            MyDataSet.Dispose()
            objAttachments = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' setup audit tab
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim objAudit As Object
            objAudit = CreateObject("BizClass.NET")
            ' Audit rows name their owner in a column called ID rather than EAModuleID.
            MyDataSet = objAudit.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & Session("RecordLockAssetID"), 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If MyDataSet.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = Color.DarkBlue
                Audit.Font.Bold = True
                If MyDataSet.Tables(0).Rows.Count = 1 Then
                    Audit.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audit")
                Else
                    Audit.Text = MyDataSet.Tables(0).Rows.Count & " " & Application.Item(Session("Language") & " Audits")
                End If
            End If
            MyDataSet.Dispose()
            objAudit = Nothing
        End If
        ' Exit Sub keeps the normal path from falling into the handler label. Because the handler
        ' is empty, a trapped error simply ends the method.
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Every caption is looked up under the key "&lt;Language&gt; &lt;English caption&gt;"; for
    ''' example, a Language of "French" reads "French Search" for the search button. A key missing
    ''' from the Application store gives the control no text.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Asset.Text = Application.Item(Session("Language") & " Asset")
        Components.Text = Application.Item(Session("Language") & " Components")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        Schedule.Text = Application.Item(Session("Language") & " Schedule")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Components")
        ShowComponents.Text = Application.Item(Session("Language") & " Show Assets Components")
        AvailableComponents.Text = Application.Item(Session("Language") & " Show Available Components")
        ShowSoftware.Text = Application.Item(Session("Language") & " Show Installed Licenses")
        ShowAvailableLicenses.Text = Application.Item(Session("Language") & " Show Available Licenses")
        AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        ClearButton.Text = Application.Item(Session("Language") & " Clear")
        RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
        YesClick.Text = Application.Item(Session("Language") & " Yes")
        NoClick.Text = Application.Item(Session("Language") & " No")
        CreateNewComponent.Text = Application.Item(Session("Language") & " Create New Component")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        Licenses.Text = Application.Item(Session("Language") & " Licenses")
    End Sub


    ''' <summary>
    ''' Tooltips exist only in English. For any other language, the controls are left with whatever
    ''' tooltips the markup gives them.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("Language") = "English" Then 'if the default language is english then use these labels
            SearchButton.ToolTip = "Click here to search for Components"
            Asset.ToolTip = "Click here to create and update Assets"
            Components.ToolTip = "Click here to view Component Information"
            Attributes.ToolTip = "Click here to create and update Attributes for the Asset"
            Finances.ToolTip = "Click here to create and update Finances for the Asset"
            Schedule.ToolTip = "Click here to create and update Schedule for the Asset"
            Associations.ToolTip = "Click here to create and update Associations for the Asset"
            Attachments.ToolTip = "Click here to view and update Attachment information for this Asset"
            Audit.ToolTip = "Click here to view Audit History for the Asset"
            ClearButton.ToolTip = "Click here to clear the Component information"
            RemoveComponent.ToolTip = "Click here to remove this Component from this Asset"
            AddComponent.ToolTip = "Click here to add this Component to this Asset"
            AvailableComponents.ToolTip = "Click here to view all Available Components"
        End If
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Every navigation handler follows the same pattern: SaveDirtyData records which asset was
    ''' open, so that Page_Load can restore this page when the user comes back. The redirect is then
    ''' the last step.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Resets the page to its default state: the asset's own components, page 0, no highlighted
    ''' row, and Add, Remove and the confirm buttons all disabled. It then rebinds. BindData makes
    ''' the grid and labels visible again if the asset has any components.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ClearDirtyData()
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        ' ClearDirtyData has already dropped the mode key, so re-adding it sets the default mode
        ' explicitly before BindData reads it.
        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Add("ShowInAssetComponentDataGrid", "Assets Components")
        AvailableComponents.Text = Application.Item(Session("Language") & " Show Available Components")
        AddComponent.Enabled = False
        AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        YesClick.Enabled = False
        NoClick.Enabled = False
        RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
        RemoveComponent.Enabled = False
        YesClick.Enabled = False
        NoClick.Enabled = False
        Session.Remove("AssetComponentsPageIndex")
        ' Storing 0 rather than removing the key means Page_Load will explicitly restore the first
        ' page on the next request.
        Session.Add("AssetComponentsPageIndex", 0)
        Session.Remove("HighlightedAssetComponentID")
        If IsNothing(Session("CurrentAsset")) = False Then
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Components for Asset") & " " & Session("CurrentAsset")
        End If
        BindData()
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Only the permission refusal is handled here. The refusal is written into ErrorMessage as a
    ''' VBScript block, so the browser shows a message box when the page renders; the box title
    ''' comes from Session("MsgBoxTitle"). When the check passes, the method returns without doing
    ''' anything else.
    ''' </summary>
    Private Sub DeleteComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") = False Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">" & "MsgBox " & Chr(34) & Application.Item(Session("Language") & " You do not have permission to delete a Component.") & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
            Exit Sub
        End If
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Asks the middle-tier EasyAccess.biz object whether the given agent holds the permission type
    ''' on the module. Any trapped error leaves the Boolean result unset, so it returns False.
    ''' </summary>
    Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        'check whether this agent has permission 
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim objRoleFunctions As Object
        Dim checksPassed As Boolean
        ' For LDAP logins, the check is made against the literal login type name instead of the
        ' individual login ID passed in.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        objRoleFunctions = CreateObject("EasyAccess.biz") 'middle tier
        checksPassed = objRoleFunctions.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = checksPassed
        objRoleFunctions = Nothing
        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' Disables the Asset tab and the search button when the user lacks Read permission on Asset.
    ''' The return value is never set, and the only caller ignores it.
    ''' </summary>
    Function SetLoginView()
        ' Hides items based on level of privileges of logged in user
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "Contact" Then
        End If
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") = False Then
            Asset.Enabled = False
            SearchButton.Enabled = False
        End If

        Exit Function
ErrorHandler:

    End Function

    ''' <summary>
    ''' Paging moves to the requested page and saves that index so the next request restores it. The
    ''' highlight is cleared because its row index referred to a row on the old page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedAssetComponentID")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", DataGrid1.CurrentPageIndex)

        BindData()
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Handles row commands from the two button columns that BindData creates: "ComponentID_Click"
    ''' comes from the C1 link column and "Action_Click" comes from the C4 action column. The row's
    ''' record key is read from the grid's DataKeys at the clicked item index.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If e.CommandName = "ComponentID_Click" Then
            Dim RecordLockID As String
            RecordLockID = DataGrid1.DataKeys(e.Item.ItemIndex)
            ' In the component modes, cell 1 is the C3 column, which holds ComponentID in both
            ' component queries. That value is stored under the CurrentComponent and
            ' RecordLockComponentID keys before the redirect to Component.aspx.
            If Session("ShowInAssetComponentDataGrid") = "Available Components" Or Session("ShowInAssetComponentDataGrid") = "Assets Components" Then
                Dim ComponentName As String
                ' The component editor's leftover session values are cleared first, so
                ' Component.aspx opens with the clicked component rather than stale edits.
                Dim objbizClass As New bizClass
                objbizClass.ClearComponentDirtyData()

                objbizClass = Nothing
                Session.Remove("AssetComponentsPageIndex")
                Session.Add("AssetComponentsPageIndex", DataGrid1.CurrentPageIndex)
                Session.Remove("AssetHighlightedComponentID")
                Session.Remove("HighlightedAssetComponentID")
                Session.Add("HighlightedAssetComponentID", e.Item.ItemIndex)
                Session.Remove("RecordLockAssetComponentID")
                Session.Add("RecordLockAssetComponentID", RecordLockID)
                ComponentName = e.Item.Cells(1).Text
                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", ComponentName)
                Session.Remove("CurrentComponent")
                Session.Add("CurrentComponent", ComponentName)
                Session.Remove("RecordLockComponentID")
                Session.Add("RecordLockComponentID", ComponentName)
                Response.Redirect("Component.aspx")
            End If

            ' In the license modes, the row's data key is stored as the software record to open
            ' and to try to lock, and the user goes to Software.aspx.
            If Session("ShowInAssetComponentDataGrid") = "Available Licenses" Or Session("ShowInAssetComponentDataGrid") = "Assets Licenses" Then
                Session.Remove("HighlightedAssetComponentID")
                Session.Add("HighlightedAssetComponentID", e.Item.ItemIndex)
                Session.Remove("RecordLockSoftwareID")
                Session.Add("RecordLockSoftwareID", RecordLockID)
                Session.Remove("RecordLockSoftwareIDTryAndGetLock")
                Session.Add("RecordLockSoftwareIDTryAndGetLock", RecordLockID)
                Response.Redirect("Software.aspx")
            End If

        End If

        ' An action click highlights the row in place without leaving the page. It stores the row
        ' position and the record key that AddComponent_Click and YesClick_Click will later parse.
        If e.CommandName = "Action_Click" Then
            Dim ActionID As String
            ActionID = DataGrid1.DataKeys(e.Item.ItemIndex)

            DataGrid1.SelectedIndex = e.Item.ItemIndex 'make sure that the row that they clicked on is selected
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White

            Session.Remove("HighlightedAssetComponentID")
            Session.Add("HighlightedAssetComponentID", e.Item.ItemIndex)
            ' The column order set in BindData decides which cell holds the key. Cell 5 is the
            ' hidden C6 column, holding IndividualLicenseID for licenses, and cell 1 is C3,
            ' holding ComponentID for components. For example, a component row showing ComponentID
            ' 42 stores "42".
            If Session("ShowInAssetComponentDataGrid") = "Available Licenses" Or Session("ShowInAssetComponentDataGrid") = "Assets Licenses" Then
                Session.Remove("AssetHighlightedComponentID")
                Session.Add("AssetHighlightedComponentID", e.Item.Cells(5).Text)
            Else
                Session.Remove("AssetHighlightedComponentID")
                Session.Add("AssetHighlightedComponentID", e.Item.Cells(1).Text)
            End If
            ' Cell 3 is the hidden C5 column. The query fills it with the literal 'Remove' for the
            ' asset's own lists and 'Add' for the available lists, so only the matching button is
            ' enabled.
            If e.Item.Cells(3).Text = "Remove" Then
                RemoveComponent.Enabled = True
            End If
            If e.Item.Cells(3).Text = "Add" Then
                AddComponent.Enabled = True
            End If
        End If
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch for the current mode. It sets the stored criteria and the
    ''' label, chooses localized headings, runs one EAGet query aliasing its columns C1 to C6,
    ''' recreates the columns, binds the data, and updates the page and count labels.
    ''' </summary>
    Sub BindData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim rs As Recordset
        Dim SearchCriteria As String
        Dim MyDataSet As Data.DataSet

        ' With no locked asset, nothing is queried and the grid keeps its previous state.
        If Session("RecordLockAssetID") Is Nothing Then
            Exit Sub
        End If
        If Session("ShowInAssetComponentDataGrid") = "Available Components" Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '' or ComponentAssetID is Null and ComponentID > 0")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Components")
        End If

        If Session("ShowInAssetComponentDataGrid") = "Assets Components" Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '" & Replace(Session("RecordLockAssetID"), "'", "''") & "'")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Components")
        End If
        If Session("ShowInAssetComponentDataGrid") = "Assets Licenses" Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "AssetID = '" & Replace(Session("RecordLockAssetID"), "'", "''") & "'")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Licenses")
        End If
        ' Only the Assets Licenses query below uses this stored criteria. The other three modes
        ' build their filters inline.
        SearchCriteria = Session("ComponentSearchCriteria")
        MyDataSet = New Data.DataSet
        ''''''''''''''''''''''''' Search for records

        Dim objComponent As Object
        objComponent = CreateObject("BizClass.NET")
        Dim rowcount As Object
        Dim boundColumn1Heading As String
        Dim boundColumn2Heading As String
        Dim boundColumn3Heading As String
        Dim boundColumn4Heading As String
        Dim boundColumn5Heading As String
        ' The aliases give every mode the same shape: C1 is the link text, C2 is the name, C3 is
        ' an ID or type, C4 and C5 hold the same Add or Remove literal, and C6 is the record key.
        ' This lets one fixed set of columns serve all four lists.
        If Session("ShowInAssetComponentDataGrid") = "Assets Components" Then
            boundColumn1Heading = Application.Item(Session("Language") & " Component")
            boundColumn2Heading = Application.Item(Session("Language") & " Component Name")
            boundColumn3Heading = Application.Item(Session("Language") & " Component ID")
            boundColumn4Heading = Application.Item(Session("Language") & " Add Component")
            boundColumn5Heading = Application.Item(Session("Language") & " Remove Component")
            ' The asset's own components are found through CurrentAsset, a quoted string, sorted
            ' by Component, with at most 9999 rows.
            MyDataSet = objComponent.EAGet("Component", "Component as C1, ComponentName as C2, ComponentID as C3,'Remove' as C4, 'Remove' as C5, ComponentID as C6", "ComponentID > 0 and ComponentAssetID = '" & Replace(Session("CurrentAsset"), "'", "''") & "'", 9999, "Component Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If Session("ShowInAssetComponentDataGrid") = "Available Components" Then
            boundColumn1Heading = Application.Item(Session("Language") & " Component")
            boundColumn2Heading = Application.Item(Session("Language") & " Component Name")
            boundColumn3Heading = Application.Item(Session("Language") & " Component ID")
            boundColumn4Heading = Application.Item(Session("Language") & " Add Component")
            boundColumn5Heading = Application.Item(Session("Language") & " Remove Component")
            MyDataSet = objComponent.EAGet("Component", "Component as C1, ComponentName as C2, ComponentID as C3,'Add' as C4, 'Add' as C5, ComponentID as C6", "ComponentId > 0 and (ComponentAssetID is Null or ComponentAssetID = '')", 9999, "Component Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If Session("ShowInAssetComponentDataGrid") = "Assets Licenses" Then
            boundColumn1Heading = Application.Item(Session("Language") & " Software ID")
            boundColumn2Heading = Application.Item(Session("Language") & " License Name")
            boundColumn3Heading = Application.Item(Session("Language") & " License Type")
            boundColumn4Heading = Application.Item(Session("Language") & " Remove License")
            boundColumn5Heading = Application.Item(Session("Language") & " Remove License")
            MyDataSet = objComponent.EAGet("IndividualLicense", "SoftwareID as C1, LicenseName as C2, LicenseType as C3,'Remove' as C4, 'Remove' as C5, IndividualLicenseID as C6", SearchCriteria, 9999, "LicenseName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If Session("ShowInAssetComponentDataGrid") = "Available Licenses" Then
            boundColumn1Heading = Application.Item(Session("Language") & " Software ID")
            boundColumn2Heading = Application.Item(Session("Language") & " License Name")
            boundColumn3Heading = Application.Item(Session("Language") & " License Type")
            boundColumn4Heading = Application.Item(Session("Language") & " Add License")
            boundColumn5Heading = Application.Item(Session("Language") & " Add License")
            ' A license is available when its AssetID is null, which is the state YesClick_Click
            ' writes when a license is removed.
            MyDataSet = objComponent.EAGet("IndividualLicense", "SoftwareID as C1, LicenseName as C2, LicenseType as C3, 'Add' as C4, 'Add' as C5, IndividualLicenseID as C6", "AssetID is Null", 9999, "LicenseName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' rowcount is the total number of rows the query returned, not just the rows on the
        ' current page. It is used as the "of" figure in the count label.
        rowcount = MyDataSet.Tables(0).Rows.Count

        ' The columns are cleared and added again on every call. The order set here fixes the cell
        ' indexes that DataGrid1_Click reads: 0 action, 1 C3, 2 C2, 3 hidden C5, 4 C1 link, 5
        ' hidden C6.
        DataGrid1.Columns.Clear()

        Dim Action As New ButtonColumn
        Action.HeaderText = boundColumn4Heading
        Action.DataTextField = "C4"
        Action.CommandName = "Action_Click"
        DataGrid1.Columns.Add(Action)

        Dim boundColumn3 As New BoundColumn
        boundColumn3.HeaderText = boundColumn3Heading
        boundColumn3.DataField = "C3"
        DataGrid1.Columns.Add(boundColumn3)

        Dim boundColumn2 As New BoundColumn
        boundColumn2.HeaderText = boundColumn2Heading
        boundColumn2.DataField = "C2"
        DataGrid1.Columns.Add(boundColumn2)

        Dim button1 As New BoundColumn
        button1.HeaderText = boundColumn5Heading
        button1.DataField = "C5"
        button1.Visible = False
        DataGrid1.Columns.Add(button1)

        Dim Component As New ButtonColumn
        Component.HeaderText = boundColumn1Heading
        Component.DataTextField = "C1"
        Component.CommandName = "ComponentID_Click"
        Component.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(Component)

        Dim boundColumn6 As New BoundColumn
        boundColumn6.HeaderText = "ActionValue"
        boundColumn6.DataField = "C6"
        boundColumn6.Visible = False
        DataGrid1.Columns.Add(boundColumn6)

        ' The display math below assumes 20 rows per page. With fewer than 20 rows, the page index
        ' is forced back to 0, so an index stored while viewing a longer list is not reused.
        If rowcount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = MyDataSet.Tables(0)
        DataGrid1.DataBind()
        ' An empty result hides the grid and the labels and disables both action buttons, because
        ' no row can be highlighted.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            RemoveComponent.Enabled = False
            AddComponent.Enabled = False
        Else
            Dim start As Integer
            Dim finish As Integer
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            ' Works out the 1-based range of rows shown. For example, page index 2 gives start =
            ' 3*20-19 = 41, and with 7 rows on that page, finish = 47, so the label reads
            ' "Displaying 41-47 Of" followed by rowcount.
            start = (DataGrid1.CurrentPageIndex + 1) * 20 - 19
            finish = start + (DataGrid1.Items.Count) - 1
            If Session("ShowInAssetComponentDataGrid") = "Available Components" Then
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & start & "-" & finish & " " & Application.Item(Session("Language") & " Of") & " " & rowcount
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & start & "-" & finish & " " & Application.Item(Session("Language") & " Of") & " " & rowcount
            End If
            NumFoundLabel.ForeColor = Color.White
        End If
        MyDataSet.Dispose()
        objComponent = Nothing
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Stores a filter on ComponentAssetID with the locked asset ID unquoted, then rebinds.
    ''' BindData then replaces that filter unless the mode is Available Licenses.
    ''' </summary>
    Private Sub SearchComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Perform search for Components
        Dim strCriteria As String
        Dim strCriteria2 As String
        Dim JoinString As String
        strCriteria = ""
        strCriteria2 = ""
        JoinString = " AND "
        If strCriteria = "" Then
            strCriteria = "ComponentAssetID = " & Session("RecordLockAssetID")
        End If
        Session.Remove("ComponentSearchCriteria")
        Session.Add("ComponentSearchCriteria", strCriteria)
        BindData()
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' Session.Abandon discards the session at the end of this request, so every session key
        ' this page relies on is gone before Login.aspx runs.
        Session.Abandon() 'kill all our session variables
        Response.Redirect("Login.aspx") 'send them back to the login page
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Looks up the login first in Agents and then in LDAPLogin, reading at most one Status value.
    ''' It returns True only when a row exists and its status does not say the login is logged out.
    ''' </summary>
    Function StillLoggedIn() As Boolean
        'This section is used to determine whether the agent should still be logged in (covers a case where they login twice from different PC's, or if they log in a second time using a different browser)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim AgentID As String
        Dim rs As Recordset
        Dim objContact As Object
        Dim Agent As Boolean
        AgentID = Replace(Session("LoginID"), "'", "''")
        objContact = CreateObject("EasyAccess.biz") 'middle tier
        rs = objContact.EAGet("Agents", "Status", "AgentID ='" & AgentID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' EOF right after opening means no Agents row has this login ID. The recordset is closed
        ' before it is reused for the LDAP lookup.
        If rs.EOF Then 'no agent with that loginid
            Agent = False
            rs.Close()
            objContact = Nothing
            objContact = CreateObject("EasyAccess.biz") 'middle tier
            rs = objContact.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & AgentID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID) 'if they aren't an agent, maybe they are a contact
            If rs.EOF Then 'not a contact, so stop looking
                Agent = False
            Else
                ' AndAlso checks for DBNull before the string comparison, so it never compares a
                ' null status. An LDAP row with a null status counts as logged in, unlike an agent
                ' row with a null status.
                If Not IsDBNull(rs.Fields("Status").Value) AndAlso rs.Fields("Status").Value = "Logged Out" Then
                    Agent = False
                Else
                    Agent = True
                End If
            End If
        Else
            rs.MoveFirst()
            If IsDBNull(rs.Fields("Status").Value) Then 'status = null means that they have never logged in
                Agent = False
            ElseIf rs.Fields("Status").Value = "Logged Out" Then
                Agent = False
            Else
                Agent = True 'otherwise all is good, and leave them logged in
            End If
        End If
        ' This final close covers whichever recordset is still open from either branch.
        rs.Close()
        objContact = Nothing
        StillLoggedIn = Agent
        Exit Function
ErrorHandler:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage")) 'send the user to their own console
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Switches the grid to available components on page 0 and clears the highlight. It then
    ''' redirects to this same page, so the next request is a fresh load that reads the new mode
    ''' from session.
    ''' </summary>
    Private Sub AvailableComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvailableComponents.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Add("ShowInAssetComponentDataGrid", "Available Components")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Components")
        Response.Redirect("AssetComponents.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Only the locked asset ID is saved, as Session("AssetID"). Page_Load compares it with
    ''' RecordLockAssetID to decide whether to call RestoreDirtyData.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If IsNothing(Session("RecordLockAssetID")) = False Then
            Session.Remove("AssetID")
            Session.Add("AssetID", Session("RecordLockAssetID"))
        End If
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Removes every AssetComponent_* value along with the grid mode and the highlight, so the next
    ''' load falls back to the asset's own components with no row selected.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("AssetID")
        Session.Remove("AssetComponent_ComponentID")
        Session.Remove("AssetComponent_Comment")
        Session.Remove("AssetComponent_SerialNumber")
        Session.Remove("AssetComponent_Model")
        Session.Remove("AssetComponent_MfgID")
        Session.Remove("AssetComponent_SupplierID")
        Session.Remove("AssetComponent_ReceivedDate")
        Session.Remove("AssetComponent_AvailabilityDate")
        Session.Remove("AssetComponent_DeployedDate")
        Session.Remove("AssetComponent_ReturnDate")
        Session.Remove("AssetComponent_SupportDate")
        Session.Remove("AssetComponent_ComponentName")
        Session.Remove("AssetComponent_Location")
        Session.Remove("AssetComponent_PartNumber")
        Session.Remove("AssetComponent_Version")
        Session.Remove("AssetComponent_MfgName")
        Session.Remove("AssetComponent_Supplier")
        Session.Remove("AssetComponent_Tier1_Text")
        Session.Remove("AssetComponent_Tier1_Value")
        Session.Remove("AssetComponent_Tier2_Text")
        Session.Remove("AssetComponent_Tier2_Value")
        Session.Remove("AssetComponent_Tier3_Text")
        Session.Remove("AssetComponent_Tier3_Value")
        Session.Remove("AssetComponent_Tier4_Text")
        Session.Remove("AssetComponent_Tier4_Value")
        Session.Remove("AssetComponent_AssetID_Text")
        Session.Remove("AssetComponent_AssetID_Value")
        Session.Remove("AssetComponent_Status_Text")
        Session.Remove("AssetComponent_Status_Value")
        Session.Remove("AssetComponent_Supported_Text")
        Session.Remove("AssetComponent_Supported_Value")
        Session.Remove("AssetComponent_OwnershipType_Text")
        Session.Remove("AssetComponent_OwnershipType_Value")
        Session.Remove("AssetComponent_DBID")

        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Remove("HighlightedAssetComponentID")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttachments.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Attaches the highlighted available component or license to the current asset through
    ''' EAUpdate. The fieldname slots hold "column = value" assignments, with only the first one or
    ''' two filled in.
    ''' </summary>
    Private Sub AddComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim AgentID As String
        Dim fieldname(255) As Object
        Dim objContact As Object
        Dim ComponentID As String
        Dim rs As New ADODB.Recordset
        Dim ComponentName As String
        Dim ReturnValue As Object
        Dim AssetID As String
        Dim Value As Object
        Dim SearchCriteria As String
        Dim NewFieldValue As String
        Dim OldFieldValue As String
        Dim OldFieldName As String
        Dim SDate As Date


        If Session("ShowInAssetComponentDataGrid") = "Available Components" Then
            ComponentID = Session("AssetHighlightedComponentID")
            AssetID = Session("CurrentAsset")
            ' The stored key must be a plain integer, because it is parsed and reformatted with
            ' the invariant culture; for example, "0042" becomes "ComponentID = 42". Text that is
            ' not an integer raises an error, so the update and the rebind are skipped when errors
            ' are trapped.
            SearchCriteria = "ComponentID = " & Long.Parse(ComponentID, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            AgentID = Replace(Session("LoginID"), "'", "''") 'because of the single quotes
            ' Components are tied to the asset through the CurrentAsset value. Licenses, below,
            ' take the locked asset ID for AssetID and CurrentAsset for AssetName.
            fieldname(0) = "ComponentAssetID = '" & Replace(AssetID, "'", "''") & "'"
            objContact = CreateObject("EasyAccess.biz")
            ReturnValue = objContact.EAUpdate(ComponentID, "Component", SearchCriteria, AgentID, fieldname, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objContact = Nothing
        End If
        If Session("ShowInAssetComponentDataGrid") = "Available Licenses" Then
            ComponentID = Session("AssetHighlightedComponentID")
            AssetID = Session("RecordLockAssetID")
            SearchCriteria = "IndividualLicenseID = " & Long.Parse(ComponentID, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            AgentID = Replace(Session("LoginID"), "'", "''") 'because of the single quotes
            fieldname(0) = "AssetID = '" & Replace(AssetID, "'", "''") & "'"
            fieldname(1) = "AssetName = '" & Replace(Session("CurrentAsset"), "'", "''") & "'"
            objContact = CreateObject("EasyAccess.biz")
            ReturnValue = objContact.EAUpdate(ComponentID, "IndividualLicense", SearchCriteria, AgentID, fieldname, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objContact = Nothing
        End If

        ' After the update, the list restarts on page 0 with no highlight and Add disabled, and
        ' the rebind drops the attached row from the available list.
        Session.Remove("AssetComponentsPageIndex")
        Session.Remove("HighlightedAssetComponentID")
        DataGrid1.CurrentPageIndex = 0
        AddComponent.Enabled = False
        BindData()
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Carries out a removal the user has confirmed. A component gets an empty ComponentAssetID and
    ''' a license gets a null AssetID and an empty AssetName, which are exactly the states the
    ''' available-list queries look for.
    ''' </summary>
    Private Sub YesClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesClick.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Dim AgentID As String
        Dim fieldname(255) As Object
        Dim objContact As Object
        Dim ComponentID As String
        Dim rs As New ADODB.Recordset
        Dim ComponentName As String
        Dim ReturnValue As Object
        Dim AssetID As String
        Dim Value As Object
        Dim SearchCriteria As String
        Dim NewFieldValue As String
        Dim OldFieldValue As String
        Dim OldFieldName As String
        Dim SDate As Date

        If Session("ShowInAssetComponentDataGrid") = "Assets Components" Then
            ComponentID = Session("AssetHighlightedComponentID")
            ' As in AddComponent_Click, the key comes from the last action click and must parse as
            ' an integer.
            SearchCriteria = "ComponentID = " & Long.Parse(ComponentID, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            AgentID = Replace(Session("LoginID"), "'", "''") 'because of the single quotes
            fieldname(0) = "ComponentAssetID = ''"
            objContact = CreateObject("EasyAccess.biz")
            ReturnValue = objContact.EAUpdate(ComponentID, "Component", SearchCriteria, AgentID, fieldname, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objContact = Nothing
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
            RemoveComponent.Enabled = True
            YesClick.Enabled = False
            NoClick.Enabled = False
        End If
        If Session("ShowInAssetComponentDataGrid") = "Assets Licenses" Then
            ComponentID = Session("AssetHighlightedComponentID")
            SearchCriteria = "IndividualLicenseID = " & Long.Parse(ComponentID, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            AgentID = Replace(Session("LoginID"), "'", "''") 'because of the single quotes
            fieldname(0) = "AssetID = NULL"
            fieldname(1) = "AssetName = ''"
            objContact = CreateObject("EasyAccess.biz")
            ReturnValue = objContact.EAUpdate(ComponentID, "IndividualLicense", SearchCriteria, AgentID, fieldname, Session("LoginType"), Session("LoginID"), Session.SessionID)
            objContact = Nothing
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove License")
            RemoveComponent.Enabled = True
            YesClick.Enabled = False
            NoClick.Enabled = False
        End If


        ' The rebind then shows the asset's list without the removed row, starting again on page
        ' 0.
        Session.Remove("AssetComponentsPageIndex")
        Session.Remove("HighlightedAssetComponentID")
        DataGrid1.CurrentPageIndex = 0
        BindData()
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' The first step of a two-step removal. It only arms the Yes and No buttons and asks "Are You
    ''' Sure?"; the highlighted key stays in session until YesClick_Click uses it.
    ''' </summary>
    Private Sub RemoveComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        YesClick.Enabled = True
        NoClick.Enabled = True
        RemoveComponent.Text = Application.Item(Session("Language") & " Are You Sure?")
        RemoveComponent.Enabled = False
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Cancels the pending removal by disarming Yes and No and making Remove clickable again. No
    ''' data is changed.
    ''' </summary>
    Private Sub NoClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoClick.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        YesClick.Enabled = False
        NoClick.Enabled = False
        RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
        RemoveComponent.Enabled = True
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Saves the open asset and returns to the asset form, the same as the Asset tab.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Starts a new asset. It clears this page's session state, sets the StartNewAsset and
    ''' CreateNewAsset flags to "True", disables the related-record tabs, and redirects to
    ''' Asset.aspx.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        ' Session keys are case-insensitive, so "RecordlockAssetID" removes the same entry that
        ' Page_Load reads as RecordLockAssetID.
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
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

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' The lock removals here run before the error trap is set, so an error in them is not trapped.
    ''' Because the locked asset ID is gone by the time SaveDirtyData runs, it finds nothing and
    ''' leaves Session("AssetID") unchanged.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Component.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetSchedule.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetFinance.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Leaves for the asset console without calling SaveDirtyData.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    ''' <summary>
    ''' Switches to the asset's own components. As with the other mode buttons, it redirects to this
    ''' page so the new mode takes effect on a fresh load.
    ''' </summary>
    Private Sub ShowComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowComponents.Click
        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Add("ShowInAssetComponentDataGrid", "Assets Components")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Components")
        Response.Redirect("AssetComponents.aspx")
    End Sub

    ''' <summary>
    ''' Switches the grid to the licenses installed on this asset, which BindData selects by
    ''' AssetID.
    ''' </summary>
    Private Sub ShowSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSoftware.Click
        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Add("ShowInAssetComponentDataGrid", "Assets Licenses")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Licenses")
        Response.Redirect("AssetComponents.aspx")
    End Sub

    ''' <summary>
    ''' Switches the grid to unassigned licenses, those with a null AssetID, so that one can be
    ''' added to this asset.
    ''' </summary>
    Private Sub ShowAvailableLicenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAvailableLicenses.Click
        Session.Remove("ShowInAssetComponentDataGrid")
        Session.Add("ShowInAssetComponentDataGrid", "Available Licenses")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Licenses")
        Response.Redirect("AssetComponents.aspx")
    End Sub

    ''' <summary>
    ''' Opens the help console without calling SaveDirtyData.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Goes to the asset's license page without calling SaveDirtyData.
    ''' </summary>
    Protected Sub Licenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub


End Class
