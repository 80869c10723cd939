Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Partial Class AssetSearch

	Inherits System.Web.UI.Page


    Public Sub PopulateTable()
        ' Errors are trapped only when Tracing is exactly "False". A trapped error jumps to the
        ' end label and ends the method silently, skipping any remaining steps.
        If Session("Tracing") = "False" Then
            On Error GoTo eh
        End If

        ' Single quotes in the login ID are doubled before it is passed to the permission check.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then

            ' The denial appears as a client-side message box. Exiting here means BindData never
            ' runs, so no results are shown.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have Asset Read Permission. "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub

        End If

        'convert descending ascending to asc desc in session variables
        If Session("gbl_SortByOrder") = "Ascending" Then
            ' The session keeps the dropdown's wording, but binding expects Asc or Desc. Remove
            ' followed by Add just overwrites the value.
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Asc")

        End If

        ' This check cannot see the value written above, because "Asc" never equals "Descending".
        If Session("gbl_SortByOrder") = "Descending" Then
            Session.Remove("gbl_SortByOrder")
            Session.Add("gbl_SortByOrder", "Desc")
        End If


        BindData()

eh:
    End Sub

    ''' <summary>
    ''' Pending data and record-lock state are saved first, because Redirect ends the request and
    ''' nothing after it runs.
    ''' </summary>
    Private Sub Asset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Asset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

        'save any changed data
        SaveDirtyData()

        'save any dirty record lock or highlights
        GoneOut()
        'send to the appropriate page
        Response.Redirect("Asset.aspx")
EH:
    End Sub

	Private Sub Contact_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

		'save any changed data
        SaveDirtyData()

		'save any dirty record lock or highlights
        GoneOut()
		'send to the appropriate page
		Response.Redirect("Contact.aspx")
EH:
    End Sub

	Private Sub Company_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

		'save any changed data
        SaveDirtyData()

		'save any dirty record lock or highlights
        GoneOut()
        'send to the appropriate page
        Response.Redirect("Company.aspx")
EH:
    End Sub

	Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

		'save any changed data
        SaveDirtyData()

		'save any dirty record lock or highlights
        GoneOut()
        'send to the appropriate page
        Response.Redirect("AssetAttachments.aspx")
EH:
    End Sub

	Private Sub KnowledgeBase_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo eh
        End If

		'save any changed data
        SaveDirtyData()

		'save any dirty record lock or highlights
        GoneOut()
		'send to the appropriate page
		Response.Redirect("Knowledgebase.aspx")

eh:
    End Sub

    Private Sub Inventory_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

        'save any changed data

        SaveDirtyData()
        'send to the appropriate page
        Response.Redirect("AssetAttributes.aspx")
EH:
    End Sub

    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

        'save any changed data - clear
        ClearDirtyData()

        AssetID.Text = ""

        ' SelectedIndex = 0 and Items(0) throw on an empty list. With error trapping on, that
        ' would skip the rest of the clearing. Only Supplier and PreSavedCriteria are guarded by a
        ' count check.
        Location.SelectedIndex = 0
        ' Blanking the selected item's text changes the first entry's label, and that label
        ' persists in view state.
        Location.SelectedItem.Text = ""

        ReceivedDate.Text = ""
        DeployedDate.Text = ""
        SupportDate.Text = ""
        SDate.Text = ""
        EDate.Text = ""

        SerialNumber.Text = ""
        AdvancedSearchCriteria.Text = ""

        Owner.Items(0).Text = ""
        Owner.SelectedIndex = 0

        StatusDropDownList.Items(0).Text = ""
        StatusDropDownList.SelectedIndex = 0

        If Supplier.Items.Count > 0 Then
            Supplier.SelectedIndex = 0
            Supplier.SelectedItem.Text = ""
        End If

        AssetClass.SelectedIndex = 0
        AssetClass.SelectedItem.Text = ""

        AssetType.SelectedIndex = 0
        AssetType.SelectedItem.Text = ""

        Priority.Items(0).Text = ""
        Priority.SelectedIndex = 0

        SortBy.Items(0).Text = ""
        SortBy.SelectedIndex = 0

        SortOrder.Items(0).Text = ""
        SortOrder.SelectedIndex = 0

        AssetName.Text = ""

        BackupAssetID.Text = ""

        BackUpDropDown.Items(0).Text = ""
        BackUpDropDown.SelectedIndex = 0

        purchaseorder.Text = ""
        
        Comment.Text = ""
        DBID.Text = ""

        If PreSavedCriteria.Items.Count > 0 Then
            PreSavedCriteria.SelectedIndex = 0
        End If

        ''clear datagrid
        DataGrid1.DataSource = Nothing
        ' The page index goes back to 0, so the next search starts on the first page and not on a
        ' page that may no longer exist.
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()

        ''page and results labels
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False

        NumFoundLabel.Text = ""

        'make sure that attributes is selected and nothing else
        If Microsoft.VisualBasic.IsNothing("me.attributeslist.selecteditem") = False Then
            AttributesList.SelectedIndex = 0
            AttributesList.SelectedItem.Text = ""
        End If

        ' One blank entry is left so the list is never empty.
        ValuesList.Items.Clear()
        ValuesList.Items.Add("")


EH:
    End Sub

	Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

		' LDAP logins are checked under a shared role name instead of the individual login ID.
		If Session("LoginType") = "LDAP-Agent" Then
			AgentID = "LDAP-Agent"
		End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim objbizClass As Object
        Dim bTest As Boolean


        ' This is a late-bound object, which needs Option Strict Off. Member names on it are
        ' resolved only at run time.
        objbizClass = CreateObject("EasyAccess.biz", "")

        bTest = objbizClass.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)

        'clean up
        CheckPermissions = bTest

        objbizClass = Nothing

' If an error jumps here, the function returns the Boolean default False, which denies the
' permission.
EH:
	End Function

    Public Function SetLoginView()
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If
        Dim bTest As Boolean

        bTest = False
        If Session("LoginType") = "Contact" Then
           
        End If

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            'turn off the search button 

            SearchButton.Enabled = False

        End If
        bTest = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Contact")
        bTest = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Company")

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset") Then
            Asset.Enabled = False
            Attributes.Enabled = False
        End If

        bTest = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Knowledgebase")

        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Whiteboard") Then
            Attachments.Enabled = False

        End If
        ' This block runs after the permission checks. When an asset is locked, Attributes and
        ' Attachments are enabled only if the matching permission is held.
        If Session("RecordLockAssetID") Is Nothing Then
            'turn off the buttons 

            Components.Enabled = False
            Attributes.Enabled = False
            Finances.Enabled = False
            Schedule.Enabled = False
            Associations.Enabled = False
            Attachments.Enabled = False
            Audit.Enabled = False
            Licenses.Enabled = False

        Else
            'turn them ON

            Components.Enabled = True
            Attributes.Enabled = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
            Finances.Enabled = True
            Schedule.Enabled = True
            Associations.Enabled = True
            Attachments.Enabled = CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Whiteboard")
            Audit.Enabled = True
            Licenses.Enabled = True

        End If

EH:
    End Function

    Sub SortResults(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)

        'handles the sorting of the datagrid
        If Session("Tracing") = "False" Then
            On Error GoTo EH
        End If

        Dim theSortExpression As String
        theSortExpression = e.SortExpression

        'toggle the sort order
        If Session("AssetSearchSortColumn") = theSortExpression Then
            ''toggle the sort order
            If Session("AssetSearchSortOrder") = "Desc" Then
                Session.Remove("AssetSearchSortOrder")
                Session.Add("AssetSearchSortOrder", "Asc")
            Else
                Session.Remove("AssetSearchSortOrder")
                Session.Add("AssetSearchSortOrder", "Desc")
            End If
        End If

        'maintain the last sort column and the highlighted column
        Session.Remove("AssetSearchSortColumn")
        Session.Add("AssetSearchSortColumn", theSortExpression)
        ' The old number is removed first, so a sort expression other than these six leaves no
        ' column number stored.
        Session.Remove("AssetSearchSortColumnNumber")

            ' The numbers map Asset→0, AssetName→1, Owner→2, Location→3, Status→4, SerialNumber→5.
            If Session("AssetSearchSortColumn") = "Asset" Then
                Session.Add("AssetSearchSortColumnNumber", 0)
            End If

            If Session("AssetSearchSortColumn") = "AssetName" Then
                Session.Add("AssetSearchSortColumnNumber", 1)
            End If

            If Session("AssetSearchSortColumn") = "Owner" Then
                Session.Add("AssetSearchSortColumnNumber", 2)
            End If

            If Session("AssetSearchSortColumn") = "Location" Then
                Session.Add("AssetSearchSortColumnNumber", 3)
            End If

            If Session("AssetSearchSortColumn") = "Status" Then
                Session.Add("AssetSearchSortColumnNumber", 4)
            End If

            If Session("AssetSearchSortColumn") = "SerialNumber" Then
                Session.Add("AssetSearchSortColumnNumber", 5)
            End If

        'rebind
        BindData()

EH:
    End Sub

    ''' <summary>
    ''' This handler has no Tracing error trap, so its errors always propagate.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        'handles paging for the datagrid
        DataGrid1.CurrentPageIndex = e.NewPageIndex
            Session.Remove("AssetSearchDatagridPage")
            ' The page is saved in session, just as it is before redirecting to Asset.aspx.
            Session.Add("AssetSearchDatagridPage", DataGrid1.CurrentPageIndex)

        'rebind
        BindData()
    End Sub

	Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        'handles the event where the user clicks a link in the datagrid
        If Session("Tracing") = "False" Then
            On Error GoTo eh
        End If

        'check for Dirty data timestamp
        Dim dblAssetDBTimestamp As Date
        ' This is the application-wide time of the last asset change, which is compared with when
        ' this session's results were built.
        dblAssetDBTimestamp = Application("AssetDBTimestamp")

		Dim objSerializableTicket As biz.bizClass

		Select Case e.CommandName
			Case "AssetID_Click"
                ''check for dirty data

                'If the app timestamp is greater then the search results timestamp
                'refresh and throw an error.  This will guarantee the highlighted row
                'corresponds to the dritty data
                If DateDiff(DateInterval.Second, dblAssetDBTimestamp, Session("AssetSearchResultsTimestamp")) < 0 AndAlso Not CurrentSession.Equals(Application("AssetSubmitterSessionID")) Then
                    ' The session recorded as the last submitter skips this refresh.
                        BindData()
                        ' The results time is reset after rebinding, so the user's next click
                        ' passes the staleness check.
                        Session.Remove("AssetSearchResultsTimestamp")
                        Session.Add("AssetSearchResultsTimestamp", Now)
                        ' The message is looked up in Application state by language prefix plus
                        ' the English text. A missing key leaves the label empty.
                        NumFoundLabel.Text = Application.Item(Session("Language") & " Sorry, the Search Results were out of date and have been refreshed. Please re-select your entry.")
                        Exit Sub
                Else
                    'Get the primary key for the selceted item.
                    'set the value to session("RecordLockTicketID") to maintain state for the other pages
                    Dim sTicketID As String

                    ' ItemIndex is the row within the current page, not across all results, so
                    ' DataKeys gives that row's key.
                    sTicketID = DataGrid1.DataKeys(e.Item.ItemIndex)

                    'Clear all dirty data before exiting
                    'need to create the managed or serializable class to do this. 

                    objSerializableTicket = New bizClass
                    objSerializableTicket.ClearassetDirtyData()
                    objSerializableTicket = Nothing

                    Session.Remove("HighlightedAssetID")
                    ' This stores a row position, not a key. It only points at the same asset
                    ' together with the page index stored below.
                    Session.Add("HighlightedAssetID", e.Item.ItemIndex)
                    'set the recordlock ticketid and tryandgetlock

                    Session.Remove("RecordLockAssetIDTryAndGetLock")
                    ' This only records which asset to try to lock. RecordLockAssetID, which
                    ' SetLoginView uses to enable the detail buttons, is not set here.
                    Session.Add("RecordLockAssetIDTryAndGetLock", sTicketID)

                    'set the related issue items to empty 
                    Session.Remove("RecordLockScheduleID")

                    Session.Remove("AssetSearchDatagridPage")
                    Session.Add("AssetSearchDatagridPage", DataGrid1.CurrentPageIndex)
                    ' Redirect ends the request, so every session update must come before it.
                    Response.Redirect("Asset.aspx")
                End If
        End Select
eh:

    End Sub

End Class
