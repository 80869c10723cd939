' Handles events on the asset-finance page: a two-step finance delete, cost center code and name
' dropdowns that fill each other, a cost type list rebuilt from the chosen category, and links to
' other pages. Data reads and the delete go through a late-bound "EasyAccess.biz" object that is
' created for each call and given the session's LoginType, LoginID and session ID. RemoveFinance
' must be clicked first, because it enables Yes and No, and either of those restores the Delete
' button. Most handlers arm an error handler only when the session value "Tracing" is "False"; a
' caught error then jumps to the labels at the end, so the handler just returns.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.Mail


Partial Class AssetFinance
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Returns the time reported by the business object. If an error is caught, control falls
    ''' through the labels and the function ends without a Return, so the caller gets the default
    ''' DateTime value.
    ''' </summary>
    Public Function GetServerTime() As System.DateTime
        On Error GoTo ErrorHandler
        ' The error handler stays armed only when the session value "Tracing" is "False", as on the
        ' other pages; with tracing on, errors surface.
        If Session("Tracing") <> "False" Then On Error GoTo 0

        Dim oRemoteObject As Object
        Dim returnValue As System.DateTime

        ' The object is created for this one call, and its reference is dropped as soon as the
        ' value has been read.
        oRemoteObject = CreateObject("EasyAccess.biz")
        returnValue = oRemoteObject.GetServerTime
        oRemoteObject = Nothing
        Return returnValue
ErrorHandler:
NoErrorHandler:
    End Function
    ''' <summary>
    ''' First step of the delete. It needs a selected finance in DBID, then turns the Delete button
    ''' into a disabled "Are you sure?" prompt and enables Yes and No for the second step.
    ''' </summary>
    Private Sub RemoveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFinance.Click
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' When nothing is selected, a VBScript MsgBox is written into the ErrorMessage label
            ' so the browser shows the localized warning, titled from the session's MsgBoxTitle.
            ' The buttons stay unchanged.
            ErrorMessage.Text = "<script language=" & Chr(34) & "vbscript" & Chr(34) & ">MsgBox " & Chr(34) & Application.Item(Session("Language") & " Please select a Finance to delete.") & Chr(34) & ", vbInformation, " & Chr(34) & Session("MsgBoxTitle") & Chr(34) & "</" + "script>"
            Exit Sub
        End If
        ' Texts are looked up in application state under the session language followed by the
        ' phrase, so each language keeps its own entry for each phrase.
        RemoveFinance.Text = Application.Item(Session("Language") & " Are you sure?")
        RemoveFinance.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub
    ''' <summary>
    ''' Second step of the delete. It parses DBID, deletes that Finance row through the business
    ''' object, refreshes the page data and resets the buttons to their state before RemoveFinance
    ''' was clicked.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0

        'Check to see if still logged in
        If IsNothing(Session("LoggedIn")) Then
            ' A missing LoggedIn value means the session has expired, so the user is sent to the
            ' login page with SessionTimeout set.
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim oRemoteObject As Object
        Dim rs As New ADODB.Recordset
        Dim sSQL As String
        Dim returnValue As String
        Dim financeID As Long

        ' The text is trimmed and then parsed with the invariant culture, so " 42 " becomes 42 and
        ' the filter reads "FinanceID = 42". Text that is not a whole number in the Long range
        ' skips the delete and leaves Yes and No enabled.
        If Not Long.TryParse(Trim(DBID.Text), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, financeID) Then GoTo NoErrorHandler

        'Delete the Finance
        sSQL = "FinanceID = " & financeID.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oRemoteObject = CreateObject("EasyAccess.biz")
        returnValue = oRemoteObject.EADelete("Finance", sSQL, Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
        oRemoteObject = Nothing
        Call Clear_Info()
        Call BindData()
        SaveFinance.Text = Application.Item(Session("Language") & " Save")

        Session.Remove("HighlightedAssetFinanceID")

        ' This is the same button reset that No_Click does, so after either answer the delete can
        ' be started again.
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    ''' <summary>
    ''' Cancels the delete. It restores the localized Delete caption and disables Yes and No without
    ''' touching any data.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub
    ''' <summary>
    ''' Calls SaveDirtyData before leaving, then goes to the page whose address is held in the
    ''' session's ConsolePage value. The Attributes, Audit, Schedule and CreateNewComponent handlers
    ''' follow the same save-then-redirect pattern, while AssetConsole, LinkButton3, HelpLink and
    ''' Licenses redirect without saving.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0
        Call SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0
        Call SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    ''' <summary>
    ''' Starts a new asset. Pending changes go through ClearDirtyData rather than being saved, the
    ''' lock and highlight session keys are removed, and StartNewAsset and CreateNewAsset are set to
    ''' "True" before the redirect to Asset.aspx.
    ''' </summary>
    Private Sub CreatetNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatetNewAsset.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0
        'clear all data so that nothing can be saved
        Call ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        ' The grid is emptied and reset to page 0, and the detail links are disabled, all before
        ' the redirect.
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
        Finance.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    ''' <summary>
    ''' These session changes run before the error handler is armed: StartNewComponent is set to
    ''' "True" and the lock and highlight keys are removed. Pending data is then saved and
    ''' Component.aspx opens.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0
        Call SaveDirtyData()
        Response.Redirect("Component.aspx")
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    ''' <summary>
    ''' Fills in the cost center name that matches the chosen code. It queries the distinct
    ''' CostCenterName values for that code in the Asset module, writes the result into the first
    ''' item of CostCenterName and selects that item.
    ''' </summary>
    Private Sub CostCenterCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CostCenterCode.SelectedIndexChanged
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0

        'Check to see if still logged in
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim iCostCode As Object
        Dim oRemoteObject As Object
        iCostCode = 0
        Dim passedChildText As String
        passedChildText = CostCenterCode.SelectedItem.Text
        ' A blank or whitespace-only code skips the lookup, leaving the name list as it is.
        If Not IsNothing(CostCenterCode.SelectedItem) And Trim(passedChildText) <> "" Then
            iCostCode = 0
            oRemoteObject = CreateObject("EasyAccess.biz")
            ' Single quotes in the item text are doubled so the text stays inside the SQL string
            ' literal; for example, A'B becomes A''B.
            rs = oRemoteObject.EASelect("Select Distinct CostCenterName " & _
            " FROM CostCenter where EAModule='Asset' and CostCenterCode='" & Replace(passedChildText, "'", "''") & "'", _
            Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                ' Each non-null row overwrites item 0, so when several names match, the last row
                ' read is the one shown. If none match, item 0 keeps its previous text.
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("CostCenterName").Value) Then
                        CostCenterName.Items(0).Text = rs.Fields("CostCenterName").Value
                        CostCenterName.Items(0).Value = rs.Fields("CostCenterName").Value
                        CostCenterName.SelectedIndex = 0
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            oRemoteObject = Nothing
        End If
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    ''' <summary>
    ''' Works like the code handler in the other direction: it looks up the codes for the chosen
    ''' name with EAGet and writes the result into the first item of CostCenterCode.
    ''' </summary>
    Private Sub CostCenterName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CostCenterName.SelectedIndexChanged
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0

        'Check to see if still logged in
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rs As New ADODB.Recordset
        Dim iCostName As Object
        Dim oRemoteObject As Object

        iCostName = 0
        Dim passedChildText As String
        passedChildText = CostCenterName.SelectedItem.Text

        If Not IsNothing(CostCenterName.SelectedItem) And Trim(passedChildText) <> "" Then
            iCostName = 0
            oRemoteObject = CreateObject("EasyAccess.biz")
            rs = oRemoteObject.EAGet("CostCenter", "CostCenterCode", "CostCenterName = '" & Replace(passedChildText, "'", "''") & "'", 9999, "CostCenterCode Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            If Not rs.EOF Then
                rs.MoveFirst()
                ' Rows come back in ascending CostCenterCode order and each one overwrites item 0.
                ' So with codes "100" and "200" for the same name, "200" ends up selected.
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("CostCenterCode").Value) Then
                        CostCenterCode.Items(0).Text = rs.Fields("CostCenterCode").Value
                        CostCenterCode.Items(0).Value = rs.Fields("CostCenterCode").Value
                        CostCenterCode.SelectedIndex = 0
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            oRemoteObject = Nothing
        End If
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    ''' <summary>
    ''' Rebuilds the CostType list from the CostCategorization rows whose Category matches the
    ''' chosen item, sorted by Type, with the same quote doubling and blank-selection skip as the
    ''' cost center handlers.
    ''' </summary>
    Private Sub CostCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CostCategory.SelectedIndexChanged
        Dim iCostType As Object
        Dim oRemoteObject As Object
        Dim rs As New ADODB.Recordset

        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0

        'Check to see if still logged in
        If IsNothing(Session("LoggedIn")) Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        iCostType = 0
        Dim passedChildText As String
        passedChildText = CostCategory.SelectedItem.Text

        If Not IsNothing(CostCategory.SelectedItem) And Trim(passedChildText) <> "" Then
            iCostType = 0
            oRemoteObject = CreateObject("EasyAccess.biz")
            rs = oRemoteObject.EAGet("CostCategorization", "Type", "Category = '" & Replace(passedChildText, "'", "''") & "'", 9999, "Type  Asc", Session.Item("LoginType"), Session.Item("LoginID"), Session.SessionID)
            ' The list is rebuilt even when no rows match, leaving only the blank entry; iCostType
            ' counts the non-null types that are added.
            CostType.Items.Clear()
            CostType.Items.Add("")
            If Not rs.EOF Then
                rs.MoveFirst()
                While Not rs.EOF
                    If Not IsDBNull(rs.Fields("Type").Value) Then
                        ' CostType is cleared above, so it holds only the types of the
                        ' selected category.
                        CostType.Items.Add(New ListItem(rs.Fields("Type").Value, rs.Fields("Type").Value))
                        iCostType = iCostType + 1
                    End If
                    rs.MoveNext()
                End While
            End If
            ' This selects the blank first entry, as the page load leaves the list.
            CostType.SelectedIndex = 0
            rs.Close()
            oRemoteObject = Nothing
        End If
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        On Error GoTo ErrorHandler
        If Session("Tracing") <> "False" Then On Error GoTo 0
        Call SaveDirtyData()
        Response.Redirect("AssetSchedule.aspx")
        GoTo NoErrorHandler
ErrorHandler:
NoErrorHandler:
    End Sub
    Private Sub AssetConsole_Click(ByVal Sender As System.Object, ByVal e As EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
    Protected Sub Licenses_Click(ByVal Sender As System.Object, ByVal e As EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub
End Class
