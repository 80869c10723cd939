' Shows a paged grid of individual software licenses and passes the user's selection to other
' pages through session state. BindData reads RecordLockSoftwareID and
' ShowInSoftwareLicenseDatagrid from the session to pick a filter, then fetches rows through the
' late-bound EasyAccess.biz EAGet call. It copies them into a DataSet and rebuilds the grid's
' columns before binding. The paging and click handlers save the page index, the highlighted row
' and the chosen license in the session, then either rebind or redirect. The navigation buttons
' call SaveDirtyData before they redirect, so the next page gets SoftwareID.
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Exception
Imports System.Environment
Imports System.Drawing
Imports System.Web.UI.WebControls

Imports Utility.modDebug


Partial Public Class SoftwareLicense
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Disables the Software control and SearchButton when CheckPermissions denies Read on
    ''' Software; the function never assigns a result, so callers get Nothing.
    ''' </summary>
    Function SetLoginView()

        ' Only when Tracing is exactly "False" do runtime errors jump to the empty label below and
        ' end the routine silently; any other value, including no value, lets errors reach the
        ' caller.
        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        If Session("LoginType") = "Contact" Then
            ' currently not used level
        End If

        ' Single quotes in the login ID are doubled before the ID is handed to the permission
        ' check.
        If CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Software") = False Then
            Software.Enabled = False
            SearchButton.Enabled = False

        Else
            ' do nothing if allowed
        End If

        Exit Function
' The handler is empty, so an error here just ends the function, leaving both controls as they
' were.
DefaultErrorHandler:

    End Function

    ''' <summary>
    ''' Stores the new page index and rebinds. The index must be set before BindData so that the
    ''' binding shows the requested page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        DataGrid1.CurrentPageIndex = e.NewPageIndex

        ' Session values are overwritten by Remove then Add, a pattern repeated throughout the
        ' page.
        Session.Remove("SoftwareLicensesPageIndex")
        Session.Add("SoftwareLicensesPageIndex", DataGrid1.CurrentPageIndex)

        ' The highlight holds a row position within a page, so it is dropped because the same
        ' position on another page is a different license.
        Session.Remove("HighlightedSoftwareLicenseID")

        BindData()

        Exit Sub
DefaultErrorHandler:

    End Sub

    ''' <summary>
    ''' Acts only on the LicenseID_Click command, which BindData assigns to the License ID button
    ''' column; any other command falls through to Exit Sub.
    ''' </summary>
    Sub DataGrid1_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        If e.CommandName = "LicenseID_Click" Then

            ' DataKeys is indexed by the clicked row's position on the current page and yields
            ' that row's key, which is the value stored for the license page below.
            Dim tmpindex As String = DataGrid1.DataKeys(e.Item.ItemIndex)

            Session.Remove("SoftwareLicensesPageIndex")
            Session.Add("SoftwareLicensesPageIndex", DataGrid1.CurrentPageIndex)

            Session.Remove("HighlightedSoftwareLicenseID")
            ' The highlight stores the row's position on the page (e.g. 3), not the license key
            ' kept in RecordLockIndividualLicenseID.
            Session.Add("HighlightedSoftwareLicenseID", e.Item.ItemIndex)

            Session.Remove("RecordLockIndividualLicenseID")
            Session.Add("RecordLockIndividualLicenseID", tmpindex)



            ' Page index, highlight and license key must all be in the session before this
            ' redirect, because SoftwareLicenses.aspx runs in a later request.
            Response.Redirect("SoftwareLicenses.aspx")
        End If

        Exit Sub
DefaultErrorHandler:

    End Sub

    ''' <summary>
    ''' Rebuilds columns and rebinds on every call. It does nothing when no software record is
    ''' locked, leaving the grid as it was.
    ''' </summary>
    Sub BindData()

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        If Session("RecordLockSoftwareID") Is Nothing Then Exit Sub

        Dim be As BoundColumn
        Dim bid As BoundColumn
        Dim bcd As BoundColumn
        Dim bcds2 As BoundColumn
        Dim bm As BoundColumn
        Dim bac As ButtonColumn

        Dim searchcriteria As String

        ' In "Available Licenses" mode the filter keeps licenses with no asset and sets the
        ' heading label; any other mode filters by the locked software ID. For example, ID 42
        ' gives "SoftwareID = 42".
        If (Session("ShowInSoftwareLicenseDatagrid") = "Available Licenses") Then
            Session.Remove("LicenseSearchCriteria")
            Session.Add("LicenseSearchCriteria", "AssetName = '' or AssetName is Null")
            LicenseLabel.Text = Application.Item(Session("Language") & " Software Licenses")
        Else
            Session.Remove("LicenseSearchCriteria")
            Session.Add("LicenseSearchCriteria", "SoftwareID = " & Session("RecordLockSoftwareID"))
        End If

        searchcriteria = Session("LicenseSearchCriteria")

        Dim myRecordset As New ADODB.Recordset
        Dim objBiz As Object
        Dim myRecordCount As Object

        objBiz = CreateObject("EasyAccess.biz")

        ' Both queries return at most 9999 rows sorted by IndividualLicenseID. They differ only in
        ' C6, which is ComponentID here and AssetName otherwise, and which feeds the hidden
        ' ActionValue column; C4 and C5 are constants that no column binds.
        If Session("ShowInSoftwareLicenseDatagrid") = "Available Licenses" Then

            myRecordset = objBiz.EAGet("IndividualLicense", "IndividualLicenseID as C1, LicenseName as C2, LicenseType as C3,'Add' as C4, 'Add' as C5, ComponentID as C6, LicenseKey as C7, AssetName as C8", "AssetName = '' or AssetName is Null", 9999, "IndividualLicenseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Else
            myRecordset = objBiz.EAGet("IndividualLicense", "IndividualLicenseID as C1, LicenseName as C2, LicenseType as C3,'Add' as C4, 'Add' as C5, AssetName as C6, LicenseKey as C7, AssetName as C8", searchcriteria, 9999, "IndividualLicenseID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If


        ' The full row count from the recordset is used later as the total in the "Displaying"
        ' label, separate from the rows on the current page.
        myRecordCount = myRecordset.RecordCount

        ' OleDbDataAdapter.Fill accepts an ADO Recordset, copying its rows into a table named
        ' "Results" that becomes Tables(0) for binding.
        Dim objDataAdapter1 As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter
        Dim objDataSet1 As DataSet = New DataSet

        ' fill dataset
        objDataAdapter1.Fill(objDataSet1, myRecordset, "Results")

        ' clear columns collection each time, otherwise page fails on sort/next/prev cmds
        DataGrid1.Columns.Clear()


        ' build bound column link
        bac = New ButtonColumn

        ' Header texts come from Application entries keyed by language plus phrase; with Language
        ' "English" the key is "English License ID".
        bac.HeaderText = Application.Item(Session("Language") & " License ID")

        ' C1 is IndividualLicenseID, so the clickable text is the license ID.
        bac.DataTextField = "C1" ' link to show on datagrid
        'set the name of this button command: used to determine the command selected by the user
        bac.CommandName = "LicenseID_Click"

        ' Blue text marks the ID column as the clickable one.
        bac.ItemStyle.ForeColor = Color.Blue()

        ' add column to datagrid
        DataGrid1.Columns.Add(bac)

        ' build bound column link
        bcds2 = New BoundColumn

        ' Visible column order is ID, Name, Type, Key, Asset; this follows the order of
        ' Columns.Add calls, not the C-number order of the query.
        bcds2.HeaderText = Application.Item(Session("Language") & " License Name")
        bcds2.DataField = "C2" ' link to show on datagrid

        ' add column to datagrid
        DataGrid1.Columns.Add(bcds2)


        ' build bound column link
        bcd = New BoundColumn

        bcd.HeaderText = Application.Item(Session("Language") & " License Type")
        bcd.DataField = "C3" ' link to show on datagrid

        ' add column to datagrid
        DataGrid1.Columns.Add(bcd)

        ' build bound column link
        bid = New BoundColumn

        bid.HeaderText = Application.Item(Session("Language") & " License Key")
        bid.DataField = "C7" ' link to show on datagrid

        ' add column to datagrid
        DataGrid1.Columns.Add(bid)


        ' build bound column link
        be = New BoundColumn

        be.HeaderText = Application.Item(Session("Language") & " Asset")
        be.DataField = "C8" ' link to show on datagrid

        ' add column to datagrid
        DataGrid1.Columns.Add(be)


        ' build bound column link
        bm = New BoundColumn

        ' ActionValue is bound to C6 but hidden, so it is not shown.
        bm.HeaderText = Application.Item(Session("Language") & " ActionValue")
        bm.DataField = "C6" ' link to show on datagrid

        ' add column to datagrid
        bm.Visible = False
        DataGrid1.Columns.Add(bm)

        ' With fewer than 10 records there is only one page at ten rows per page, so a page index
        ' left over from earlier paging is reset to the first page.
        If myRecordCount < 10 Then
            DataGrid1.CurrentPageIndex = 0
        End If


        ' set datagrid properties
        DataGrid1.DataSource = objDataSet1.Tables(0)
        DataGrid1.DataBind()


        ' An empty result hides the grid and page label and disables RemoveComponent.
        If DataGrid1.Items.Count = 0 Then 'no records found
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
            RemoveComponent.Enabled = False
        Else
            ' The page index is zero-based, so index 2 of PageCount 5 reads "Viewing Page 3 Of 5".
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Color.White
            DataGrid1.Visible = True

            ' Assumes ten rows per page. Page index 2 gives LowRecord 21; with 7 rows shown
            ' HighRecord is 27, so the text is "Displaying 21-27 Of 27" when the total is 27.
            Dim LowRecord As Integer = (DataGrid1.CurrentPageIndex + 1) * 10 - 9
            Dim HighRecord As Integer = LowRecord + DataGrid1.Items.Count - 1


            ' Both branches build the same text.
            If (Session("ShowInSoftwareLicenseDatagrid") = "Available Licenses") Then
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & LowRecord & "-" & HighRecord & " " & Application.Item(Session("Language") & " Of") & " " & myRecordCount

            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & LowRecord & "-" & HighRecord & " " & Application.Item(Session("Language") & " Of") & " " & myRecordCount
            End If
            NumFoundLabel.ForeColor = Color.White
        End If

        objDataAdapter1.Dispose()


        'clean up
        objBiz = Nothing

        Exit Sub
DefaultErrorHandler:

    End Sub

    ''' <summary>
    ''' Abandoning the session clears every value the grid relies on before the user is sent to
    ''' Login.aspx.
    ''' </summary>
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        Session.Abandon()
        Response.Redirect("Login.aspx")

        Exit Sub
DefaultErrorHandler:
    End Sub

    ''' <summary>
    ''' Looks the user up in Agents first and falls back to LDAPLogin only when no Agents row
    ''' exists. If an error hits the empty handler, the function returns its default, False.
    ''' </summary>
    Function StillLoggedIn() As Boolean

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        Dim LoginID As String
        ' Quotes are doubled because the ID is embedded inside a quoted criteria string.
        LoginID = Replace(Session("LoginID"), "'", "''")

        Dim myRecordset As ADODB.Recordset
        Dim objBiz As Object

        objBiz = CreateObject("EasyAccess.biz")


        ' One row at most is requested; Status decides the result.
        myRecordset = objBiz.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


        If myRecordset.EOF Then
            StillLoggedIn = False
            ' clean up
            myRecordset.Close()
            objBiz = Nothing

            ' A fresh business object is created for the second lookup after the first is
            ' released.
            objBiz = CreateObject("EasyAccess.biz")

            myRecordset = objBiz.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If myRecordset.EOF Then
                StillLoggedIn = False
            Else
                ' Unlike the Agents branch, a null Status here counts as still logged in; only the
                ' exact text "Logged Out" returns False.
                If Not IsDBNull(myRecordset.Fields("Status").Value) AndAlso myRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If

        Else
            ' In the Agents branch, a null Status or "Logged Out" returns False; any other status
            ' returns True.
            myRecordset.MoveFirst()

            If IsDBNull(myRecordset.Fields("Status").Value) Then
                StillLoggedIn = False
            Else

                If myRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If

            End If

        End If

        ' clean up
        myRecordset.Close()
        objBiz = Nothing

        Exit Function
DefaultErrorHandler:

    End Function

    ''' <summary>
    ''' Sets SoftwareID from the locked record before leaving for the profile page.
    ''' </summary>
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

        Exit Sub
DefaultErrorHandler:
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        SaveDirtyData()
        ' The console page URL comes from the session, so it depends on what was stored there at
        ' login.
        Response.Redirect(Session("ConsolePage"))

        Exit Sub
DefaultErrorHandler:
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareAssociations.aspx")

        Exit Sub
DefaultErrorHandler:
    End Sub

    ''' <summary>
    ''' Copies the locked software ID into SoftwareID so the next page can reload that record; when
    ''' nothing is locked, any older SoftwareID stays as it is.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        If Not IsNothing(Session("RecordLockSoftwareID")) Then
            Session.Remove("SoftwareID")
            Session.Add("SoftwareID", Session("RecordLockSoftwareID"))
        End If

        Exit Sub
DefaultErrorHandler:

    End Sub

    ''' <summary>
    ''' Removes SoftwareID, every SoftwareComponent_ form value, the grid mode and the highlight.
    ''' Without ShowInSoftwareLicenseDatagrid, BindData falls back to filtering by software ID.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        Session.Remove("SoftwareID")

        Session.Remove("SoftwareComponent_ComponentID")
        Session.Remove("SoftwareComponent_Comment")
        Session.Remove("SoftwareComponent_SerialNumber")
        Session.Remove("SoftwareComponent_Model")
        Session.Remove("SoftwareComponent_MfgID")
        Session.Remove("SoftwareComponent_SupplierID")
        Session.Remove("SoftwareComponent_ReceivedDate")
        Session.Remove("SoftwareComponent_AvailabilityDate")
        Session.Remove("SoftwareComponent_DeployedDate")
        Session.Remove("SoftwareComponent_ReturnDate")
        Session.Remove("SoftwareComponent_SupportDate")
        Session.Remove("SoftwareComponent_ComponentName")
        Session.Remove("SoftwareComponent_Location")
        Session.Remove("SoftwareComponent_PartNumber")
        Session.Remove("SoftwareComponent_Version")
        Session.Remove("SoftwareComponent_MfgName")
        Session.Remove("SoftwareComponent_Supplier")
        Session.Remove("SoftwareComponent_Tier1_Text")
        Session.Remove("SoftwareComponent_Tier1_Value")
        Session.Remove("SoftwareComponent_Tier2_Text")
        Session.Remove("SoftwareComponent_Tier2_Value")
        Session.Remove("SoftwareComponent_Tier3_Text")
        Session.Remove("SoftwareComponent_Tier3_Value")
        Session.Remove("SoftwareComponent_Tier4_Text")
        Session.Remove("SoftwareComponent_Tier4_Value")
        Session.Remove("SoftwareComponent_SoftwareID_Text")
        Session.Remove("SoftwareComponent_SoftwareID_Value")
        Session.Remove("SoftwareComponent_Status_Text")
        Session.Remove("SoftwareComponent_Status_Value")
        Session.Remove("SoftwareComponent_Supported_Text")
        Session.Remove("SoftwareComponent_Supported_Value")
        Session.Remove("SoftwareComponent_OwnershipType_Text")
        Session.Remove("SoftwareComponent_OwnershipType_Value")
        Session.Remove("SoftwareComponent_LicenseType_Text")
        Session.Remove("SoftwareComponent_LicenseType_Value")
        Session.Remove("SoftwareComponent_DBID")


        Session.Remove("ShowInSoftwareLicenseDatagrid")


        Session.Remove("HighlightedSoftwareLicenseID")

        Exit Sub
DefaultErrorHandler:

    End Sub

    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler


        Exit Sub
DefaultErrorHandler:

    End Sub

    ''' <summary>
    ''' As with the other navigation buttons, SoftwareID is saved before the redirect.
    ''' </summary>
    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then On Error GoTo DefaultErrorHandler

        SaveDirtyData()
        Response.Redirect("SoftwareAttachments.aspx")

        Exit Sub
DefaultErrorHandler:
    End Sub


End Class
