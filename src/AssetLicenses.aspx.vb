' Shows a paged grid for the asset held in the session and lets the user attach the highlighted
' row to that asset or detach it. The grid switches between four lists: the asset's components,
' unassigned components, the asset's licenses and unassigned licenses. Page_Load checks login and
' permissions, sets captions, restores the grid page and highlight, calls BindData, then fills
' record counts on the asset's related links. Nearly all state lives in session keys:
' ShowInAssetLicenseDataGrid selects the list, RecordLockAssetID and CurrentAsset name the asset,
' and AssetComponentsPageIndex and HighlightedAssetComponentID keep the grid position across
' requests. Row clicks store the chosen row's IDs, and the Add and Yes handlers write them back
' through late-bound business objects before rebinding.
Option Strict Off
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.UI.WebControls
Imports ADODB

Partial Public Class AssetLicenses
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on Init, before Page_Load, so designer setup is done before any session checks.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The order matters. Redirects run before any data access, and the mode and page index are set
    ''' before BindData. The highlight is applied after BindData because the grid's items only exist
    ''' once it has bound.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When Session("Tracing") is "False", any runtime error jumps to ErrorExit and the rest of
        ' the method is skipped silently. For any other value, including a missing key, which
        ' compares as an empty string, errors propagate to normal ASP.NET error handling. Most
        ' handlers below repeat this pattern.
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        ' Contact logins never see this page; Response.Redirect sends them to their console page
        ' and ends the request there.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(CStr(Session("ConsolePage")))
        End If

        ' ErrorMessage can carry a script written by DeleteComponent_Click, and blanking it on
        ' each request keeps that message box from reappearing.
        ErrorMessage.Text = ""

        ' The Nothing check runs first so a missing key never reaches the numeric comparison. A
        ' stored LCID of 0 leaves the session culture unchanged.
        If Not IsNothing(Session("LCID")) Then
            If Session("LCID") <> 0 Then
                Session.LCID = CInt(Session("LCID"))
            End If
        End If

        ' A missing LoggedIn key means the session expired or was never logged in, so the login
        ' page receives the timeout flag.
        If (Session("LoggedIn") Is Nothing) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' StillLoggedIn returns False when the status lookup finds "Logged Out", finds no record,
        ' or fails with trapping on, so each of those cases lands on the login page.
        If Not StillLoggedIn() Then Response.Redirect("Login.aspx")

        ' Quotes in the login ID are doubled before the permission check. CheckPermissions also
        ' returns False if its business object call fails with trapping on, so such a failure
        ' redirects to Contact.aspx instead of showing the grid.
        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Asset") Then Response.Redirect("Contact.aspx")

        ' Repeats the login-status test, but LDAP-Agent logins pass even when the status check
        ' returns False.
        If Not StillLoggedIn() And Session("LoginType") <> "LDAP-Agent" Then
            Response.Redirect("Login.aspx")
        End If

        ' Tool tips are set only on the first GET. Control properties set here travel in view
        ' state, so they survive postbacks.
        If Not Page.IsPostBack Then
            LoadToolTips()
        End If

        ' Translated captions are likewise kept by view state after the first load. The Add and
        ' Remove captions are reassigned below on every request anyway.
        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        ' xAssetID holds the asset currently locked for editing, or an empty string when no asset
        ' is locked.
        Dim xAssetID As String

        If Not IsNothing(Session("RecordLockAssetID")) Then
            xAssetID = CStr(Session("RecordLockAssetID"))
        Else
            xAssetID = ""
        End If

        ' Only disables the Asset and Search links for users without Read permission on assets.
        SetLoginView()

        If Not Page.IsPostBack Then
            ' SaveDirtyData copies RecordLockAssetID into AssetID before navigating away, so a
            ' match here means the user is returning to the same asset.
            If Not IsNothing(Session("AssetID")) And Session("AssetID") = xAssetID Then
                RestoreDirtyData()
            End If
        End If

        If IsNothing(Session("ComponentSearchCriteria")) Then
            ' Default filter for the asset's components. BindData replaces it in three of the four
            ' modes and uses a fixed filter for available licenses.
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '" & Replace(CStr(Session("RecordLockAssetID")), "'", "''") & "'")
        End If

        If Not IsNothing(Session("CurrentAsset")) Then
            ' BindData overwrites this label afterwards in three of the four modes.
            AssetComponentsLabel.Text = "Licenses for Asset " & Session("CurrentAsset")
        End If

        ' Set the Asset Components Label to the Desired Value
        If IsNothing(Session("ShowInAssetLicenseDataGrid")) Then
            ' On a first visit the grid shows the asset's licenses.
            Session.Add("ShowInAssetLicenseDataGrid", "Assets Licenses")
        End If
        ' In Available Components mode the filter matches components with no asset, meaning either
        ' an empty ComponentAssetID or a NULL one.
        If Session("ShowInAssetLicenseDataGrid") = "Available Components" Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '' or ComponentAssetID is Null")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Components")
        End If

        If Session("ShowInAssetLicenseDataGrid") = "Available Licenses" Then
            ' The Add and Remove buttons are relabeled on every request because their text depends
            ' on the current mode: license modes use the License wording and component modes use
            ' the Component wording.
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove License")
            AddComponent.Text = Application.Item(Session("Language") & " Add License")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Licenses")
        End If

        If Session("ShowInAssetLicenseDataGrid") = "Assets Licenses" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove License")
            AddComponent.Text = Application.Item(Session("Language") & " Add License")
        End If

        If Session("ShowInAssetLicenseDataGrid") = "Available Components" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
            AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        End If

        If Session("ShowInAssetLicenseDataGrid") = "Assets Components" Then
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
            AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        End If

        If Not IsNothing(Session("AssetComponentsPageIndex")) Then
            ' The page index must be restored before BindData so the bind produces the page the
            ' user was last on. BindData resets it to 0 when fewer than 20 rows come back.
            DataGrid1.CurrentPageIndex = CInt(Session("AssetComponentsPageIndex"))
        End If

        BindData()

        ' HighlightedAssetComponentID is an item index on the current grid page, not a database
        ' ID. For example, clicking the third row stores 2, and row 2 of the rebound page is then
        ' drawn gray on white.
        If Not IsNothing(Session("HighlightedAssetComponentID")) Then
            DataGrid1.SelectedIndex = CInt(Session("HighlightedAssetComponentID"))
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            ' Add is enabled whenever any row is highlighted, whatever the mode.
            AddComponent.Enabled = True
        Else
            AddComponent.Enabled = False
        End If

        Dim MyValue As Object

        ' The counts below run only when an asset is locked. Each block creates its own business
        ' object and fetches the matching IDs. When at least one row exists, it shows the count in
        ' bold dark blue on the related link; with no rows, the caption set by Translate stays.
        If Not IsNothing(Session("RecordLockAssetID")) Then
            Dim MyDataset As New DataSet

            ' Get the Assets Components count
            If Not IsNothing(Session("CurrentAsset")) Then
                MyValue = CreateObject("BizClass.NET")
                ' Components are matched on the CurrentAsset value as a quoted string, while the
                ' other counts use the numeric AssetKey.
                MyDataset = MyValue.EAGet("Component", "ComponentID", "ComponentAssetID = '" & Replace(CStr(Session("CurrentAsset")), "'", "''") & "' and ComponentID > 0", 999, "ComponentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

                If MyDataset.Tables(0).Rows.Count > 0 Then
                    Components.ForeColor = Color.DarkBlue
                    Components.Font.Bold = True
                    ' Picks singular or plural: one row gives "1 Component" and three rows give "3
                    ' Components".
                    If MyDataset.Tables(0).Rows.Count = 1 Then
                        Components.Text = CStr(MyDataset.Tables(0).Rows.Count) & " Component"
                    Else
                        Components.Text = CStr(MyDataset.Tables(0).Rows.Count) & " Components"
                    End If
                End If

                ' The dataset is disposed and the object reference dropped before the next block
                ' reuses both variables.
                MyDataset.Dispose()
                MyValue = Nothing
            End If

            ' CLng forces the locked asset ID to a whole number before it is placed unquoted in
            ' the filters below, so "42" becomes "AssetID = 42". A non-numeric ID raises an error
            ' here, which with trapping on skips every remaining count.
            Dim AssetKey As String = CStr(CLng(Session("RecordLockAssetID")))

            'get Assets License count 
            MyValue = CreateObject("BizClass.NET")
            ' Licenses are tied to the asset through IndividualLicense.AssetID, the same column
            ' BindData and the Add and Yes handlers use.
            MyDataset = MyValue.EAGet("IndividualLicense", "IndividualLicenseID", "AssetID = " & AssetKey, 999, "IndividualLicenseID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Licenses.ForeColor = Color.DarkBlue
                Licenses.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    ' The unit word comes from an Application item keyed by language, such as
                    ' "English License". One row yields "1 License" and two rows yield "2
                    ' Licenses".
                    Licenses.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " License")
                Else
                    Licenses.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Licenses")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing

            ' Get the Assets Attribute Count
            MyValue = CreateObject("BizClass.NET")
            ' Attributes, finances, schedules and attachments all use the generic EAModule and
            ' EAModuleID pair, with the module set to 'Asset'.
            MyDataset = MyValue.EAGet("Attribute", "AttributeID", "EAModule = 'Asset' and EAModuleID = " & AssetKey, 999, "AttributeID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Attributes.ForeColor = Color.DarkBlue
                Attributes.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    Attributes.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attribute")
                Else
                    Attributes.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attributes")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing


            ' Get the Assets Finance Count
            MyValue = CreateObject("BizClass.NET")
            MyDataset = MyValue.EAGet("Finance", "FinanceID", "EAModule = 'Asset' and EAModuleID = " & AssetKey, 999, "FinanceID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Finances.ForeColor = Color.DarkBlue
                Finances.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    Finances.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Finance")
                Else
                    Finances.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Finances")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing

            ' Get the Assets Schedule count
            MyValue = CreateObject("BizClass.NET")
            MyDataset = MyValue.EAGet("Schedule", "ScheduleID", "EAModule = 'Asset' and EAModuleID = " & AssetKey, 999, "ScheduleID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Schedule.ForeColor = Color.DarkBlue
                Schedule.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    Schedule.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Schedule")
                Else
                    Schedule.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Schedules")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing

            ' Get the Assets Association Count
            MyValue = CreateObject("BizClass.NET")
            ' An association counts whether the asset is on the first side or the associated side.
            MyDataset = MyValue.EAGet("Association", "AssociationID", "(EAModule = 'Asset' and EAModuleID = " & AssetKey & ") or (AssociatedEAModule = 'Asset' and AssociatedEAModuleID = " & AssetKey & ")", 999, "AssociationID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Associations.ForeColor = Color.DarkBlue
                Associations.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    Associations.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Association")
                Else
                    Associations.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Associations")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing

            ' Get the Assets Attachments Count
            MyValue = CreateObject("BizClass.NET")
            MyDataset = MyValue.EAGet("Attachments", "AttachmentID", "EAModule = 'Asset' and EAModuleID = " & AssetKey, 999, "AttachmentID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Attachments.ForeColor = Color.DarkBlue
                Attachments.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    Attachments.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachment")
                Else
                    Attachments.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Attachments")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing

            ' Get the Assets Audit Count 
            MyValue = CreateObject("BizClass.NET")
            ' Audit rows name the record in an ID column rather than in EAModuleID.
            MyDataset = MyValue.EAGet("Audit", "AuditID", "EAModule = 'Asset' and ID = " & AssetKey, 999, "AuditID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If MyDataset.Tables(0).Rows.Count > 0 Then
                Audit.ForeColor = Color.DarkBlue
                Audit.Font.Bold = True
                If MyDataset.Tables(0).Rows.Count = 1 Then
                    Audit.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Audit")
                Else
                    Audit.Text = CStr(MyDataset.Tables(0).Rows.Count) & " " & Application.Item(Session("Language") & " Audits")
                End If
            End If

            MyDataset.Dispose()
            MyValue = Nothing
        End If
ErrorExit:
    End Sub

    ''' <summary>
    ''' Looks up each caption in application state under the key "&lt;Language&gt; &lt;English
    ''' caption&gt;". For example, with Session("Language") set to "French", the Search button reads
    ''' the item "French Search". A missing key returns Nothing.
    ''' </summary>
    Private Sub Translate()
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Asset.Text = Application.Item(Session("Language") & " Asset")
        ' The count links get plain captions here, and Page_Load replaces them with counts when
        ' rows exist.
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
    ''' Only English gets tool tips; for any other language the controls keep whatever tool tips the
    ''' markup gives them.
    ''' </summary>
    Private Sub LoadToolTips()
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click here to search for Components"
            Me.Asset.ToolTip = "Click here to create and update Assets"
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
ErrorExit:
    End Sub

    ''' <summary>
    ''' The navigation handlers share one pattern: SaveDirtyData records the current asset in
    ''' Session("AssetID"), then the redirect ends the request.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetSearch.aspx")
ErrorExit:
    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("Asset.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Empties and hides the grid, drops the AssetComponent_* keys through ClearDirtyData, and
    ''' resets to Assets Components mode, page 0 and no highlight. The final BindData reloads the
    ''' asset's components, so when rows exist the grid and its labels become visible again.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        ClearDirtyData()

        ' Binding Nothing clears the rows that view state carried over from the last request.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        ' ClearDirtyData already removed the mode key, so it is added back as Assets Components to
        ' give BindData a mode to use.
        Session.Remove("ShowInAssetLicenseDataGrid")
        Session.Add("ShowInAssetLicenseDataGrid", "Assets Components")
        AvailableComponents.Text = Application.Item(Session("Language") & " Show Available Components")
        AddComponent.Enabled = False
        AddComponent.Text = Application.Item(Session("Language") & " Add Component")
        ' Disabling Yes and No cancels any pending removal confirmation.
        YesClick.Enabled = False
        NoClick.Enabled = False
        RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
        RemoveComponent.Enabled = False
        YesClick.Enabled = False
        NoClick.Enabled = False
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        Session.Remove("HighlightedAssetComponentID")

        If Not IsNothing(Session("CurrentAsset")) Then
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Components for Asset") & " " & Session("CurrentAsset")
        End If

        BindData()
ErrorExit:
    End Sub

    ''' <summary>
    ''' Only reports a missing Delete permission. It writes a VBScript MsgBox block into the
    ''' ErrorMessage label for the client to run, with Chr(34) supplying the double quotes.
    ''' Page_Load blanks the label on the next request.
    ''' </summary>
    Private Sub DeleteComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Delete", "Asset") Then
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session("Language") & " You do not have permission to delete a Component.") & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</script>"
        End If
ErrorExit:
    End Sub

    ''' <summary>
    ''' Asks the EasyAccess.biz object whether the login may perform PermissionType on EAModule.
    ''' LDAP logins are checked under their login type instead of an agent ID. With trapping on, a
    ''' failed call leaves the function at its default value, False.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If
        Dim Biz As Object = CreateObject("EasyAccess.biz")
        Dim ContactsCanSeeOtherContacts As Boolean = Biz.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = ContactsCanSeeOtherContacts
        Biz = Nothing
ErrorExit:
    End Function

    ''' <summary>
    ''' Disables the Asset and Search links when the login lacks Read permission on Asset.
    ''' </summary>
    Public Function SetLoginView()
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        If Session("LoginType") = "Contact" Then
        End If

        If Not CheckPermissions(Replace(CStr(Session("LoginID")), "'", "''"), "Read", "Asset") Then
            Asset.Enabled = False
            SearchButton.Enabled = False
        End If
ErrorExit:
    End Function

    ''' <summary>
    ''' The new index is saved so Page_Load restores it on later requests. The highlight is dropped
    ''' because it is an item index and would point at a different row on the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("HighlightedAssetComponentID")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", CInt(DataGrid1.CurrentPageIndex))
        BindData()
ErrorExit:
    End Sub

    ''' <summary>
    ''' Handles grid commands. Cell positions follow the column order BindData builds: 0 is the
    ''' action button (C4), 1 is C3, 2 is C2, 3 is the hidden C5, 4 is the link button (C1) and 5 is
    ''' the hidden C6.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        If e.CommandName = "ComponentID_Click" Then
            ' DataKeys is indexed by the clicked item's position on the current page.
            Dim ID As String = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))
            ' Component rows open Component.aspx. Component dirty data is cleared first. Then the
            ' page index, the highlight and the component's lock keys are stored so both pages can
            ' pick up where they left off.
            If Session("ShowInAssetLicenseDataGrid") = "Available Components" Or Session("ShowInAssetLicenseDataGrid") = "Assets Components" Then
                Dim BizObject As New bizClass
                BizObject.ClearComponentDirtyData()
                BizObject = Nothing
                Session.Remove("AssetComponentsPageIndex")
                Session.Add("AssetComponentsPageIndex", CInt(DataGrid1.CurrentPageIndex))
                Session.Remove("AssetHighlightedComponentID")
                Session.Remove("HighlightedAssetComponentID")
                Session.Add("HighlightedAssetComponentID", e.Item.ItemIndex)
                Session.Remove("RecordLockAssetComponentID")
                Session.Add("RecordLockAssetComponentID", ID)
                ' In the component modes, Cells(1) holds C3, which is the ComponentID.
                Dim NewComponentID As String = e.Item.Cells(1).Text
                Session.Remove("RecordLockComponentIDTryAndGetLock")
                Session.Add("RecordLockComponentIDTryAndGetLock", NewComponentID)
                Session.Remove("CurrentComponent")
                Session.Add("CurrentComponent", NewComponentID)
                Session.Remove("RecordLockComponentID")
                Session.Add("RecordLockComponentID", NewComponentID)
                Response.Redirect("Component.aspx")
            End If
            ' License rows open Software.aspx, with the row's data key stored as the software lock
            ' ID.
            If Session("ShowInAssetLicenseDataGrid") = "Available Licenses" Or Session("ShowInAssetLicenseDataGrid") = "Assets Licenses" Then
                Session.Remove("HighlightedAssetComponentID")
                Session.Add("HighlightedAssetComponentID", e.Item.ItemIndex)
                Session.Remove("RecordLockSoftwareID")
                Session.Add("RecordLockSoftwareID", ID)
                Session.Remove("RecordLockSoftwareIDTryAndGetLock")
                Session.Add("RecordLockSoftwareIDTryAndGetLock", ID)
                Response.Redirect("Software.aspx")
            End If
        End If

        ' An action click only highlights the row and stores its ID. The database changes later,
        ' through the Add button or the Remove-then-Yes pair.
        If e.CommandName = "Action_Click" Then
            Dim ID As String = CStr(DataGrid1.DataKeys(e.Item.ItemIndex))
            DataGrid1.SelectedIndex = e.Item.ItemIndex
            DataGrid1.SelectedItem.BackColor = Color.Gray
            DataGrid1.SelectedItem.ForeColor = Color.White
            Session.Remove("HighlightedAssetComponentID")
            Session.Add("HighlightedAssetComponentID", e.Item.ItemIndex)
            ' License modes take the license ID from hidden cell 5 (C6), and component modes take
            ' the ComponentID from cell 1 (C3). AddComponent_Click and YesClick_Click read this
            ' key back through CLng.
            If Session("ShowInAssetLicenseDataGrid") = "Available Licenses" Or Session("ShowInAssetLicenseDataGrid") = "Assets Licenses" Then
                Session.Remove("AssetHighlightedComponentID")
                Session.Add("AssetHighlightedComponentID", e.Item.Cells(5).Text)
            Else
                Session.Remove("AssetHighlightedComponentID")
                Session.Add("AssetHighlightedComponentID", e.Item.Cells(1).Text)
            End If
            ' Cell 3 is the hidden C5 column. It holds the literal 'Remove' in lists of the
            ' asset's own items and 'Add' in lists of available items, and that decides which
            ' button becomes usable.
            If e.Item.Cells(3).Text = "Remove" Then
                RemoveComponent.Enabled = True
            End If
            If e.Item.Cells(3).Text = "Add" Then
                AddComponent.Enabled = True
            End If
        End If
ErrorExit:
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the current mode, and returns without touching the grid when no asset
    ''' is locked. Each query aliases its columns C1 to C6 so one column layout serves all four
    ''' lists. C1 is the link text, C2 a name, C3 an ID or type, C4 and C5 the literal action word,
    ''' and C6 the row's ID.
    ''' </summary>
    Public Sub BindData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        If Session("RecordLockAssetID") Is Nothing Then Return
        Dim SesCriteria As String
        Dim ColHeading As String
        Dim LocationHeading As String
        Dim CompIDHeading As String
        Dim AddHeading As String
        Dim RemoveHeading As String


        ' Sets the mode-specific filter and title. The stored criteria is read back only for
        ' Assets Licenses, because the other queries below carry their own filters.
        If (Session("ShowInAssetLicenseDataGrid") = "Available Components") Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '' or ComponentAssetID is Null and ComponentID > 0")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Components")
        End If

        If (Session("ShowInAssetLicenseDataGrid") = "Assets Components") Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "ComponentAssetID = '" & Replace(CStr(Session("RecordLockAssetID")), "'", "''") & "'")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Components")
        End If

        If (Session("ShowInAssetLicenseDataGrid") = "Assets Licenses") Then
            Session.Remove("ComponentSearchCriteria")
            Session.Add("ComponentSearchCriteria", "AssetID = '" & Replace(CStr(Session("RecordLockAssetID")), "'", "''") & "'")
            AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Licenses")
        End If

        SesCriteria = CStr(Session("ComponentSearchCriteria"))

        Dim MyValue As Object
        Dim MyDataset As New DataSet
        MyValue = CreateObject("BizClass.NET")
        ' Assets Components and Available Components both select Component rows. They differ in
        ' the filter and in the action word: 'Remove' for components already on the asset, 'Add'
        ' for unassigned ones.
        If (Session("ShowInAssetLicenseDataGrid") = "Assets Components") Then
            ColHeading = Application.Item(Session("Language") & " Component")
            LocationHeading = Application.Item(Session("Language") & " Component Name")
            CompIDHeading = Application.Item(Session("Language") & " Component ID")
            AddHeading = Application.Item(Session("Language") & " Add Component")
            RemoveHeading = Application.Item(Session("Language") & " Remove Component")
            MyDataset = MyValue.EAGet("Component", "Component as C1, ComponentName as C2, ComponentID as C3,'Remove' as C4, 'Remove' as C5, ComponentID as C6", "ComponentID > 0 and ComponentAssetID = '" & Replace(CStr(Session("CurrentAsset")), "'", "''") & "'", 9999, "Component Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If (Session("ShowInAssetLicenseDataGrid") = "Available Components") Then
            ColHeading = Application.Item(Session("Language") & " Component")
            LocationHeading = Application.Item(Session("Language") & " Component Name")
            CompIDHeading = Application.Item(Session("Language") & " Component ID")
            AddHeading = Application.Item(Session("Language") & " Add Component")
            RemoveHeading = Application.Item(Session("Language") & " Remove Component")
            ' Matches the values YesClick_Click writes when a component is removed: an empty
            ' ComponentAssetID qualifies a component for this list.
            MyDataset = MyValue.EAGet("Component", "Component as C1, ComponentName as C2, ComponentID as C3,'Add' as C4, 'Add' as C5, ComponentID as C6", "ComponentId > 0 and (ComponentAssetID is Null or ComponentAssetID = '')", 9999, "Component Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' Licenses use SoftwareID as the link text and put IndividualLicenseID in C6, which the
        ' row handlers read as the license ID.
        If (Session("ShowInAssetLicenseDataGrid") = "Assets Licenses") Then
            ColHeading = Application.Item(Session("Language") & " Software ID")
            LocationHeading = Application.Item(Session("Language") & " License Name")
            CompIDHeading = Application.Item(Session("Language") & " License Type")
            AddHeading = Application.Item(Session("Language") & " Remove License")
            RemoveHeading = Application.Item(Session("Language") & " Remove License")
            MyDataset = MyValue.EAGet("IndividualLicense", "SoftwareID as C1, LicenseName as C2, LicenseType as C3,'Remove' as C4, 'Remove' as C5, IndividualLicenseID as C6", SesCriteria, 9999, "LicenseName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        If (Session("ShowInAssetLicenseDataGrid") = "Available Licenses") Then
            ColHeading = Application.Item(Session("Language") & " Software ID")
            LocationHeading = Application.Item(Session("Language") & " License Name")
            CompIDHeading = Application.Item(Session("Language") & " License Type")
            AddHeading = Application.Item(Session("Language") & " Add License")
            RemoveHeading = Application.Item(Session("Language") & " Add License")
            ' Available licenses are those with a NULL AssetID. YesClick_Click sets AssetID back
            ' to NULL, so a removed license reappears here.
            MyDataset = MyValue.EAGet("IndividualLicense", "SoftwareID as C1, LicenseName as C2, LicenseType as C3, 'Add' as C4, 'Add' as C5, IndividualLicenseID as C6", "AssetID is Null", 9999, "LicenseName Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' RowCount counts every row across all pages. It supplies the "Of" total and the
        ' single-page check.
        Dim RowCount As Object = MyDataset.Tables(0).Rows.Count

        ' Columns are rebuilt on every bind so the headings follow the current mode. The order in
        ' which they are added fixes the cell positions that DataGrid1_Click reads.
        DataGrid1.Columns.Clear()

        Dim Col0 As New ButtonColumn
        Col0.HeaderText = AddHeading
        Col0.DataTextField = "C4"
        Col0.CommandName = "Action_Click"
        DataGrid1.Columns.Add(Col0)

        Dim Col3 As New BoundColumn
        Col3.HeaderText = CompIDHeading
        Col3.DataField = "C3"
        DataGrid1.Columns.Add(Col3)

        Dim Col2 As New BoundColumn
        Col2.HeaderText = LocationHeading
        Col2.DataField = "C2"
        DataGrid1.Columns.Add(Col2)

        ' Hidden columns still produce cells, and DataGrid1_Click reads those cells for the action
        ' word and the row ID.
        Dim Col4 As New BoundColumn
        Col4.HeaderText = RemoveHeading
        Col4.DataField = "C5"
        Col4.Visible = False
        DataGrid1.Columns.Add(Col4)

        Dim Col1 As New ButtonColumn
        Col1.HeaderText = ColHeading
        Col1.DataTextField = "C1"
        Col1.CommandName = "ComponentID_Click"
        Col1.ItemStyle.ForeColor = Color.Blue
        DataGrid1.Columns.Add(Col1)

        Dim Col10 As New BoundColumn
        Col10.HeaderText = "ActionValue"
        Col10.DataField = "C6"
        Col10.Visible = False
        DataGrid1.Columns.Add(Col10)

        ' Fewer than 20 rows fit on one page, so any saved page index is reset to 0 before
        ' binding.
        If RowCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = MyDataset.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            RemoveComponent.Enabled = False
            AddComponent.Enabled = False
        Else
            ' For example, "Viewing Page 3 Of 3" when CurrentPageIndex is 2 and there are three
            ' pages.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True
            ' Rows are numbered from 1 with 20 per page. Page index 2 gives FirstRow = (3 × 20) −
            ' 19 = 41. With 7 items on that page, LastRow = 41 + 7 − 1 = 47, shown as "Displaying
            ' 41-47 Of 47".
            Dim FirstRow As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim LastRow As Integer = FirstRow + DataGrid1.Items.Count - 1

            If Session("ShowInAssetLicenseDataGrid") = "Available Components" Then
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRow & "-" & LastRow & " " & Application.Item(Session("Language") & " Of") & " " & RowCount
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRow & "-" & LastRow & " " & Application.Item(Session("Language") & " Of") & " " & RowCount
            End If
            NumFoundLabel.ForeColor = Color.White
        End If
        MyDataset.Dispose()
        MyValue = Nothing
ErrorExit:
    End Sub

    ''' <summary>
    ''' Points the criteria at the asset's components using the numeric asset ID, then rebinds.
    ''' SesCriteria starts empty, so the If always fills it. BindData then replaces the criteria in
    ''' every mode except Available Licenses.
    ''' </summary>
    Private Sub SearchComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        Dim SesCriteria As String = ""
        Dim caIDSearchType As String = " AND "

        If SesCriteria = "" Then
            SesCriteria = "ComponentAssetID = " & CStr(CLng(Session("RecordLockAssetID")))
        End If

        Session.Remove("ComponentSearchCriteria")
        Session.Add("ComponentSearchCriteria", SesCriteria)
        BindData()
ErrorExit:
    End Sub

    ''' <summary>
    ''' Abandon discards every session key, so the login page starts from an empty session.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        Session.Abandon()
        Response.Redirect("Login.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Reads the Status of the agent record for the login ID, and reads the LDAPLogin record
    ''' instead when no agent matches. For agents, a NULL status counts as logged out. For LDAP
    ''' logins only the text "Logged Out" does, so a NULL LDAP status counts as still logged in. No
    ''' record in either table gives False, as does any error with trapping on.
    ''' </summary>
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        Dim oRs As Recordset
        Dim ContactID As String = Replace(CStr(Session("LoginID")), "'", "''")
        Dim Biz As Object = CreateObject("EasyAccess.biz")
        oRs = Biz.EAGet("Agents", "Status", "AgentID ='" & ContactID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If oRs.EOF Then
            StillLoggedIn = False
            ' The first recordset is closed and a new business object is created before the second
            ' lookup, because oRs and Biz are reused.
            oRs.Close()
            Biz = Nothing
            Biz = CreateObject("EasyAccess.biz")
            oRs = Biz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & ContactID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If oRs.EOF Then
                StillLoggedIn = False
            Else
                ' AndAlso keeps the string comparison from running on a DBNull value.
                If Not IsDBNull(oRs.Fields("Status").Value) AndAlso oRs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            oRs.MoveFirst()
            If IsDBNull(oRs.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If oRs.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        oRs.Close()
        Biz = Nothing
ErrorExit:
    End Function

    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' The console page comes from the session, the same target used for Contact logins in
    ''' Page_Load.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect(CStr(Session("ConsolePage")))
ErrorExit:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Stores Available Components mode with page 0 and no highlight, then sends the user to
    ''' AssetComponents.aspx.
    ''' </summary>
    Private Sub AvailableComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvailableComponents.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        Session.Remove("ShowInAssetLicenseDataGrid")
        Session.Add("ShowInAssetLicenseDataGrid", "Available Components")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Components")
        Response.Redirect("AssetComponents.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Copies the locked asset ID into AssetID, and stores nothing when no asset is locked. On
    ''' return, Page_Load compares the two values to decide whether to call RestoreDirtyData.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        If Not IsNothing(Session("RecordLockAssetID")) Then
            Session.Remove("AssetID")
            Session.Add("AssetID", Session("RecordLockAssetID"))
        End If
ErrorExit:
    End Sub

    ''' <summary>
    ''' Removes the AssetID marker, every AssetComponent_* field key, the grid mode and the
    ''' highlight. A caller that needs a mode afterwards must add it back, as ClearButton_Click
    ''' does.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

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
        Session.Remove("ShowInAssetLicenseDataGrid")
        Session.Remove("HighlightedAssetComponentID")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Called from Page_Load on a first GET when AssetID matches the locked asset.
    ''' </summary>
    Private Sub RestoreDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

ErrorExit:
    End Sub


    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetAttachments.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Attaches the highlighted row to the current asset. The ID comes from
    ''' AssetHighlightedComponentID, set by DataGrid1_Click, and CLng makes it numeric before it
    ''' goes into the filter. A missing or non-numeric value raises an error, and with trapping on
    ''' nothing is updated. strSQL holds the "column = value" assignments passed to EAUpdate.
    ''' </summary>
    Private Sub AddComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        Dim MyValue As Object
        Dim rs As New Recordset
        Dim strSQL(255) As Object
        Dim NewValue As Object


        If (Session("ShowInAssetLicenseDataGrid") = "Available Components") Then
            Dim AvailableComponentID As String = CStr(CLng(Session("AssetHighlightedComponentID")))
            Dim NewAsset As String = CStr(Session("CurrentAsset"))
            Dim SesCriteria As String = "ComponentID = " & AvailableComponentID
            Dim AgentID As String = Replace(CStr(Session("LoginID")), "'", "''")

            ' Components are linked by the asset's display value in CurrentAsset. Licenses are
            ' linked by the numeric lock ID together with the asset name.
            strSQL(0) = "ComponentAssetID = '" & Replace(NewAsset, "'", "''") & "'"

            MyValue = CreateObject("EasyAccess.biz")
            NewValue = MyValue.EAUpdate(AvailableComponentID, "Component", SesCriteria, AgentID, strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            MyValue = Nothing
        End If

        If (Session("ShowInAssetLicenseDataGrid") = "Available Licenses") Then
            Dim AvailableComponentID As String = CStr(CLng(Session("AssetHighlightedComponentID")))
            Dim NewAsset As String = CStr(Session("RecordLockAssetID"))
            Dim SesCriteria As String = "IndividualLicenseID = " & AvailableComponentID
            Dim AgentID As String = Replace(CStr(Session("LoginID")), "'", "''")

            strSQL(0) = "AssetID = '" & Replace(NewAsset, "'", "''") & "'"
            strSQL(1) = "AssetName = '" & Replace(CStr(Session("CurrentAsset")), "'", "''") & "'"

            MyValue = CreateObject("EasyAccess.biz")
            NewValue = MyValue.EAUpdate(AvailableComponentID, "IndividualLicense", SesCriteria, AgentID, strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            MyValue = Nothing
        End If

        ' The attached item leaves the available list, so the old page index and row highlight no
        ' longer apply. Both are reset and the grid rebinds at page 0.
        Session.Remove("AssetComponentsPageIndex")
        Session.Remove("HighlightedAssetComponentID")

        DataGrid1.CurrentPageIndex = 0
        AddComponent.Enabled = False
        BindData()
ErrorExit:
    End Sub

    ''' <summary>
    ''' Second step of a removal, reached after RemoveComponent_Click enables Yes and No. It
    ''' detaches the highlighted row from the asset and rebinds from page 0.
    ''' </summary>
    Private Sub YesClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesClick.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        Dim MyValue As Object
        Dim rs As New Recordset
        Dim strSQL(255) As Object
        Dim NewValue As Object

        If (Session("ShowInAssetLicenseDataGrid") = "Assets Components") Then
            Dim AvailableComponentID As String = CStr(CLng(Session("AssetHighlightedComponentID")))
            Dim SesCriteria As String = "ComponentID = " & AvailableComponentID
            Dim AgentID As String = Replace(CStr(Session("LoginID")), "'", "''")
            ' An empty ComponentAssetID is one of the two values the Available Components filter
            ' accepts, so the component shows up there again.
            strSQL(0) = "ComponentAssetID = ''"
            MyValue = CreateObject("EasyAccess.biz")
            NewValue = MyValue.EAUpdate(AvailableComponentID, "Component", SesCriteria, AgentID, strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            MyValue = Nothing
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
            RemoveComponent.Enabled = True
            YesClick.Enabled = False
            NoClick.Enabled = False
        End If

        If (Session("ShowInAssetLicenseDataGrid") = "Assets Licenses") Then
            Dim AvailableComponentID As String = CStr(CLng(Session("AssetHighlightedComponentID")))
            Dim SesCriteria As String = "IndividualLicenseID = " & AvailableComponentID
            Dim AgentID As String = Replace(CStr(Session("LoginID")), "'", "''")

            ' A NULL AssetID is what the Available Licenses query matches, and AssetName is
            ' blanked along with it.
            strSQL(0) = "AssetID = NULL"
            strSQL(1) = "AssetName = ''"

            MyValue = CreateObject("EasyAccess.biz")
            NewValue = MyValue.EAUpdate(AvailableComponentID, "IndividualLicense", SesCriteria, AgentID, strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
            MyValue = Nothing
            RemoveComponent.Text = Application.Item(Session("Language") & " Remove License")
            RemoveComponent.Enabled = True
            YesClick.Enabled = False
            NoClick.Enabled = False
        End If

        Session.Remove("AssetComponentsPageIndex")
        Session.Remove("HighlightedAssetComponentID")
        DataGrid1.CurrentPageIndex = 0
        BindData()
ErrorExit:
    End Sub

    ''' <summary>
    ''' First step of a removal, which changes no data yet. Yes and No become clickable, and the
    ''' button asks for confirmation and disables itself until one of them is clicked.
    ''' </summary>
    Private Sub RemoveComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        YesClick.Enabled = True
        NoClick.Enabled = True
        RemoveComponent.Text = Application.Item(Session("Language") & " Are You Sure?")
        RemoveComponent.Enabled = False
ErrorExit:
    End Sub

    ''' <summary>
    ''' Cancels the pending removal. The caption returns to the component wording even in license
    ''' modes, until Page_Load relabels it on the next request.
    ''' </summary>
    Private Sub NoClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoClick.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit
        YesClick.Enabled = False
        NoClick.Enabled = False
        RemoveComponent.Text = Application.Item(Session("Language") & " Remove Component")
        RemoveComponent.Enabled = True
ErrorExit:
    End Sub

    ''' <summary>
    ''' Does the same as Asset_Click: saves the asset marker and opens Asset.aspx.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("Asset.aspx")
ErrorExit:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' Clears the asset's dirty data and lock keys, sets the StartNewAsset and CreateNewAsset flags
    ''' to "True", blanks the grid and disables the related links, then opens Asset.aspx to start a
    ''' new asset.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        ClearDirtyData()

        Session.Remove("RecordLockAssetIDTryAndGetLock")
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
ErrorExit:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")
ErrorExit:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' The lock keys are removed and StartNewComponent is set before the error handler is
    ''' installed, so errors in these steps propagate even with trapping on. Session keys are
    ''' case-insensitive, so SaveDirtyData then finds no locked asset and stores nothing.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("Component.aspx")
ErrorExit:
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetSchedule.aspx")
ErrorExit:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorExit

        SaveDirtyData()
        Response.Redirect("AssetFinance.aspx")
ErrorExit:
    End Sub

    ''' <summary>
    ''' A plain redirect without SaveDirtyData, so on return Page_Load's restore check depends on
    ''' whatever an earlier save stored.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

    ''' <summary>
    ''' Sets Assets Components mode at page 0 with no highlight before leaving for
    ''' AssetComponents.aspx.
    ''' </summary>
    Private Sub ShowComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowComponents.Click
        Session.Remove("ShowInAssetLicenseDataGrid")
        Session.Add("ShowInAssetLicenseDataGrid", "Assets Components")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Components")
        Response.Redirect("AssetComponents.aspx")
    End Sub

    ''' <summary>
    ''' Redirecting to this same page makes the next load a fresh GET. Page_Load then reapplies tool
    ''' tips and translation and binds the asset's licenses from page 0.
    ''' </summary>
    Private Sub ShowSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSoftware.Click
        Session.Remove("ShowInAssetLicenseDataGrid")
        Session.Add("ShowInAssetLicenseDataGrid", "Assets Licenses")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Asset Licenses")
        Response.Redirect("AssetLicenses.aspx")
    End Sub

    ''' <summary>
    ''' Works like ShowSoftware_Click, but selects the unassigned licenses, whose rows offer Add
    ''' instead of Remove.
    ''' </summary>
    Private Sub ShowAvailableLicenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowAvailableLicenses.Click
        Session.Remove("ShowInAssetLicenseDataGrid")
        Session.Add("ShowInAssetLicenseDataGrid", "Available Licenses")
        Session.Remove("AssetComponentsPageIndex")
        Session.Add("AssetComponentsPageIndex", 0)
        DataGrid1.CurrentPageIndex = 0
        Session.Remove("HighlightedAssetComponentID")
        AssetComponentsLabel.Text = Application.Item(Session("Language") & " Available Licenses")
        Response.Redirect("AssetLicenses.aspx")
    End Sub

    ''' <summary>
    ''' A plain redirect; no session state is saved first.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' Opens the component list without calling SaveDirtyData.
    ''' </summary>
    Protected Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        Response.Redirect("AssetComponents.aspx")
    End Sub
    
End Class
