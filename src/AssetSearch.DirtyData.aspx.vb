' Keeps the asset search form's entries across page changes by copying non-blank fields into
' session keys prefixed "AssetSearch_" and later writing them back into the controls. The
' Schedule, Attributes, Finances and Audit buttons save the form before they redirect, while
' CreateNewAsset and StartNewIncident_Click clear it through bizClass. RestoreDirtyData selects
' drop-down items by searching each list's Items, so it only works once those lists have been
' filled. AttributesList_SelectedIndexChanged fills ValuesList with the distinct stored values for
' the chosen attribute. In most handlers, errors are swallowed when session "Tracing" is "False"
' and are raised otherwise.
Imports ADODB
Imports System.io
Imports System.Web.UI.WebControls
Imports System.Web.UI


Partial Public Class AssetSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Controls are declared WithEvents so the Handles clauses below can attach to their events;
    ''' most of them are read by SaveDirtyData or written by RestoreDirtyData.
    ''' </summary>
    Protected WithEvents SortBy As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SortOrder As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SaveSrchCheckBox As System.Web.UI.WebControls.CheckBox
    Protected WithEvents EDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents SDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents StartNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Asset As System.Web.UI.WebControls.Button
    Protected WithEvents Components As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents SupportDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents DeployedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Comment As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Priority As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Owner As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetID As System.Web.UI.WebControls.TextBox
    Protected WithEvents StatusDropDownList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ReceivedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents BackUpDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Schedule As System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewAsset As System.Web.UI.WebControls.LinkButton

    Protected WithEvents AssetConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Supplier As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ValuesList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AttributesList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AdvancedSearchCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents Location As System.Web.UI.WebControls.DropDownList

#Region " SaveDirtyData "

    ''' <summary>
    ''' Writes each form field to its own session key, but only when the field is not blank. A field
    ''' the user has emptied therefore leaves its earlier session value in place, and
    ''' RestoreDirtyData will bring that value back. Owner, StatusDropDownList, Priority,
    ''' BackUpDropDown, SortBy and SortOrder store both Text and Value, because the restore looks
    ''' them up by Value. Location and Supplier store only the text.
    ''' </summary>
    Private Sub SaveDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If Trim(AssetID.Text).Length <> 0 Then
            Session.Remove("AssetSearch_AssetID")
            Session.Add("AssetSearch_AssetID", AssetID.Text)
        End If
        If Trim(Location.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_Location")
            Session.Add("AssetSearch_Location", Location.SelectedItem.Text)
        End If
        If Trim(ReceivedDate.Text).Length <> 0 Then
            Session.Remove("AssetSearch_ReceivedDate")
            Session.Add("AssetSearch_ReceivedDate", ReceivedDate.Text)
        End If
        If Trim(DeployedDate.Text).Length <> 0 Then
            Session.Remove("AssetSearch_DeployedDate")
            Session.Add("AssetSearch_DeployedDate", DeployedDate.Text)
        End If
        If Trim(SupportDate.Text).Length <> 0 Then
            Session.Remove("AssetSearch_SupportDate")
            Session.Add("AssetSearch_SupportDate", SupportDate.Text)
        End If
        If Trim(SDate.Text).Length <> 0 Then
            Session.Remove("AssetSearch_SDate")
            Session.Add("AssetSearch_SDate", SDate.Text)
        End If
        If Trim(EDate.Text).Length <> 0 Then
            Session.Remove("AssetSearch_EDate")
            Session.Add("AssetSearch_EDate", EDate.Text)
        End If

        If Trim(AdvancedSearchCriteria.Text).Length <> 0 Then
            Session.Remove("AssetSearch_AdvancedSearchCriteria")
            Session.Add("AssetSearch_AdvancedSearchCriteria", AdvancedSearchCriteria.Text)
        End If
        If Trim(Owner.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_Owner_Text")
            Session.Add("AssetSearch_Owner_Text", Owner.SelectedItem.Text)
            Session.Remove("AssetSearch_Owner_Value")
            Session.Add("AssetSearch_Owner_Value", Owner.SelectedItem.Value)
        End If
        If Trim(StatusDropDownList.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_StatusDropDownList_Text")
            Session.Add("AssetSearch_StatusDropDownList_Text", StatusDropDownList.SelectedItem.Text)
            Session.Remove("AssetSearch_StatusDropDownList_Value")
            Session.Add("AssetSearch_StatusDropDownList_Value", StatusDropDownList.SelectedItem.Value)
        End If
        If Trim(Supplier.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_Supplier")
            Session.Add("AssetSearch_Supplier", Supplier.SelectedItem.Text)
        End If
        If Trim(Priority.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_Priority_Text")
            Session.Add("AssetSearch_Priority_Text", Priority.SelectedItem.Text)
            Session.Remove("AssetSearch_Priority_Value")
            Session.Add("AssetSearch_Priority_Value", Priority.SelectedItem.Value)
        End If
        If Trim(AssetName.Text).Length <> 0 Then
            Session.Remove("AssetSearch_AssetName")
            Session.Add("AssetSearch_AssetName", AssetName.Text)
        End If
        If Trim(BackUpDropDown.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_BackUpDropDown_Text")
            Session.Add("AssetSearch_BackUpDropDown_Text", BackUpDropDown.SelectedItem.Text)
            Session.Remove("AssetSearch_BackUpDropDown_Value")
            Session.Add("AssetSearch_BackUpDropDown_Value", BackUpDropDown.SelectedItem.Value)
        End If
        If Trim(DBID.Text).Length <> 0 Then
            Session.Remove("AssetSearch_DBID")
            Session.Add("AssetSearch_DBID", DBID.Text)
        End If
        If Trim(SortBy.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_SortBy_Text")
            Session.Add("AssetSearch_SortBy_Text", SortBy.SelectedItem.Text)
            Session.Remove("AssetSearch_SortBy_Value")
            Session.Add("AssetSearch_SortBy_Value", SortBy.SelectedItem.Value)
        End If
        If Trim(SortOrder.SelectedItem.Text).Length <> 0 Then
            Session.Remove("AssetSearch_SortOrder_Text")
            Session.Add("AssetSearch_SortOrder_Text", SortOrder.SelectedItem.Text)
            Session.Remove("AssetSearch_SortOrder_Value")
            Session.Add("AssetSearch_SortOrder_Value", SortOrder.SelectedItem.Value)
        End If
        ' The key is only ever set here, never removed. Unchecking the box after a save leaves
        ' "checked" in the session.
        If SaveSrchCheckBox.Checked = True Then
            Session.Remove("AssetSearch_SaveSrchCheckBox")
            Session.Add("AssetSearch_SaveSrchCheckBox", "checked")
        End If

' Normal execution also falls through to this label. It is empty, so reaching it either way simply
' ends the method.
ErrorHandler:
        'error: do nothing because it possible for Items.colletion to be empty
    End Sub

#End Region

#Region " ClearDirtyData "

    ''' <summary>
    ''' The clearing itself is done by bizClass.ClearAssetDirtyData. Any error it raises is
    ''' swallowed when tracing is off.
    ''' </summary>
    Private Sub ClearDirtyData()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim DCO As New bizClass
        DCO.ClearAssetDirtyData()
        DCO = Nothing
ErrorHandler:
    End Sub

#End Region

#Region " RestoreDirtyData "

    ''' <summary>
    ''' Reverses SaveDirtyData. Text boxes get the saved string directly, Location and Supplier are
    ''' matched by item text, and the other drop-downs are matched by item value. If no item
    ''' matches, FindByText or FindByValue returns Nothing and IndexOf gives -1, so SelectedIndex
    ''' becomes -1 and the list's selection is cleared.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If IsNothing(Session("AssetSearch_AssetID")) = False Then AssetID.Text = Session("AssetSearch_AssetID")
        If IsNothing(Session("AssetSearch_Location")) = False Then
            Location.SelectedIndex = Location.Items.IndexOf(Location.Items.FindByText(Session("AssetSearch_Location")))
        End If
        If IsNothing(Session("AssetSearch_ReceivedDate")) = False Then ReceivedDate.Text = Session("AssetSearch_ReceivedDate")
        If IsNothing(Session("AssetSearch_DeployedDate")) = False Then DeployedDate.Text = Session("AssetSearch_DeployedDate")
        If IsNothing(Session("AssetSearch_SupportDate")) = False Then SupportDate.Text = Session("AssetSearch_SupportDate")
        If IsNothing(Session("AssetSearch_SDate")) = False Then SDate.Text = Session("AssetSearch_SDate")
        If IsNothing(Session("AssetSearch_EDate")) = False Then EDate.Text = Session("AssetSearch_EDate")
        If IsNothing(Session("AssetSearch_AdvancedSearchCriteria")) = False Then AdvancedSearchCriteria.Text = Session("AssetSearch_AdvancedSearchCriteria")
        If IsNothing(Session("AssetSearch_Supplier")) = False Then Supplier.SelectedIndex = Supplier.Items.IndexOf(Supplier.Items.FindByText(Session("AssetSearch_Supplier")))
        If IsNothing(Session("AssetSearch_AssetName")) = False Then AssetName.Text = Session("AssetSearch_AssetName")
        If IsNothing(Session("AssetSearch_DBID")) = False Then DBID.Text = Session("AssetSearch_DBID")

        ' Uses And, not AndAlso, so both sides are evaluated even when the key is missing. This
        ' line can only tick the box; it never unticks it.
        If Not IsNothing(Session("AssetSearch_SaveSrchCheckBox")) And Session("AssetSearch_SaveSrchCheckBox") = "checked" Then SaveSrchCheckBox.Checked = True

        'misc drop down restores
        If IsNothing(Session("AssetSearch_Owner_Value")) = False Then Owner.SelectedIndex = Owner.Items.IndexOf(Owner.Items.FindByValue(Session("AssetSearch_Owner_Value")))
        ' As in the other restores, a failure such as a list whose Items lookup raises an error
        ' skips every remaining line to ErrorHandler, when tracing is off.
        If IsNothing(Session("AssetSearch_StatusDropDownList_Value")) = False Then StatusDropDownList.SelectedIndex = StatusDropDownList.Items.IndexOf(StatusDropDownList.Items.FindByValue(Session("AssetSearch_StatusDropDownList_Value")))
        If IsNothing(Session("AssetSearch_Priority_Value")) = False Then Priority.SelectedIndex = Priority.Items.IndexOf(Priority.Items.FindByValue(Session("AssetSearch_Priority_Value")))
        If IsNothing(Session("AssetSearch_BackUpDropDown_Value")) = False Then BackUpDropDown.SelectedIndex = BackUpDropDown.Items.IndexOf(BackUpDropDown.Items.FindByValue(Session("AssetSearch_BackUpDropDown_Value")))
        If IsNothing(Session("AssetSearch_SortBy_Value")) = False Then SortBy.SelectedIndex = SortBy.Items.IndexOf(SortBy.Items.FindByValue(Session("AssetSearch_SortBy_Value")))
        If IsNothing(Session("AssetSearch_SortOrder_Value")) = False Then SortOrder.SelectedIndex = SortOrder.Items.IndexOf(SortOrder.Items.FindByValue(Session("AssetSearch_SortOrder_Value")))
ErrorHandler:
        'error: do nothing because it possible for Items.colletion to be empty
    End Sub

#End Region

#Region " StartNewIncident_Click "


    ''' <summary>
    ''' Clears the saved search and sets the "StartNewIncident" flag, then sends the user to
    ''' Incident.aspx. The flag is written before the redirect because Response.Redirect ends the
    ''' request, so nothing after it runs.
    ''' </summary>
    Private Sub StartNewIncident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'only clear when user clicks on the start new button from their incident.aspx
        ClearDirtyData()
        Session.Remove("StartNewIncident")
        Session.Add("StartNewIncident", "True")
        Response.Redirect("Incident.aspx")
ErrorHandler:
    End Sub

#End Region

#Region " Schedule_Click "

    ''' <summary>
    ''' Saving has to come before the redirect. Response.Redirect ends the current request, so
    ''' anything placed after it would never run.
    ''' </summary>
    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("AssetSchedule.aspx")
ErrorHandler:
    End Sub

#End Region

#Region " Attributes_Click "

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
ErrorHandler:
    End Sub

#End Region

#Region " Finances_Click "

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("AssetFinance.aspx")
ErrorHandler:
    End Sub

#End Region

#Region " Audit_Click "

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")
ErrorHandler:
    End Sub

#End Region

#Region " CreateNewAsset_Click "

    ''' <summary>
    ''' Resets the page to start a new asset. It clears the saved search, removes the record-lock
    ''' and highlighted-component session keys, sets the "StartNewAsset" and "CreateNewAsset" flags,
    ''' empties the grid and disables the detail buttons, then redirects to Asset.aspx.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        'clear the console for the next incident
        'should clear notebooks, linked incidents, client details, asset details, contact details
        ClearDirtyData()

        'AssetID release record lock
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")

        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")

        'clear the datagrid
        DataGrid1.DataSource = Nothing
        ' Sets the grid back to page 0 before binding, so a later bind does not try to open a page
        ' number beyond the new data.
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
        'AssetID release record lock
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")
ErrorHandler:
    End Sub

#End Region

#Region " AssetConsole_Click "

    ''' <summary>
    ''' Leaves without calling SaveDirtyData, so form entries typed since the last save are not
    ''' kept.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub

#End Region

#Region " PreDefinedAssets_Click "

    ''' <summary>
    ''' Redirects without saving the form, like AssetConsole_Click.
    ''' </summary>
    Private Sub PreDefinedAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDefinedAssets.Click
        Response.Redirect("PreDefinedAsset.aspx")
    End Sub

#End Region

#Region " AttributesList_SelectedIndexChanged "

    ''' <summary>
    ''' Rebuilds ValuesList whenever a different attribute is chosen. The list ends up holding every
    ''' distinct value recorded for that attribute name in the PreDefinedAttribute and Attribute
    ''' tables, for the Asset module.
    ''' </summary>
    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' A missing "LoggedIn" session value is treated as an expired session and sends the user
        ' to the login page.
        If Session("LoggedIn") Is Nothing Then Response.Redirect("Login.aspx?SessionTimeout=True")
        Dim objAction As Object
        Dim objRst As New Recordset
        ' The second test reads as (Length = 0) = False, meaning the selected value is not blank.
        ' For example, a value of " " trims to length 0, so 0 = 0 is True, True = False is False,
        ' and the whole block is skipped.
        If IsNothing(AttributesList.SelectedItem.Text) = False And Trim(AttributesList.SelectedItem.Value).Length = 0 = False Then
            Dim AttributeID As Object = AttributesList.SelectedItem.Value
            Dim AttributeName As Object = AttributesList.SelectedItem.Text
            ' The list starts with a single blank entry, so no real value is selected until the
            ' user picks one.
            ValuesList.Items.Clear()
            ValuesList.Items.Add(" ")
            ' A late-bound object is created by ProgID, and EASelect is passed the session's login
            ' type, login ID and session ID along with the SQL.
            objAction = CreateObject("EasyAccess.biz", "")
            ' Single quotes in the attribute name are doubled so that it stays one SQL literal;
            ' for example, O'Neil becomes O''Neil. UNION drops values that appear in both tables,
            ' and the merged result is sorted ascending.
            objRst = objAction.EASelect("" & _
            "Select Distinct AttributeValue FROM PreDefinedAttribute WHERE EAModule = 'Asset' and AttributeName = '" & _
            Replace(AttributesList.SelectedItem.Text, "'", "''") & "' union select Distinct AttributeValue from Attribute WHERE EAModule = 'Asset' " & _
            " and Attribute = '" & Replace(AttributesList.SelectedItem.Text, "'", "''") & "' ORDER BY AttributeValue ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            'get the attributes values from the attributes tables and insert into the valueslist 
            If objRst.EOF = False Then
                Do While objRst.EOF = False
                    ' Each value is used as both the item text and the item value.
                    ValuesList.Items.Add(New ListItem(objRst.Fields("AttributeValue").Value, objRst.Fields("AttributeValue").Value))
                    objRst.MoveNext()
                Loop
            End If
            ' Close is only reached when no error occurs. An error in the loop jumps past it to
            ' ErrorHandler, which closes the recordset if it is still open.
            objRst.Close()
            ' The object reference is released only on the success path.
            objAction = Nothing

        End If

' Runs after both success and error. On success the recordset is already closed, so the State
' check skips Close. If CreateObject fails, objRst is still the unopened New Recordset, which is
' also skipped.
ErrorHandler:
        'error: close the recordset if it is still open
        If Not objRst Is Nothing AndAlso objRst.State = ObjectStateEnum.adStateOpen Then objRst.Close()
    End Sub


#End Region

#Region " HelpLink_Click "

    ''' <summary>
    ''' Redirects to the help page without saving the form.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

#End Region

    ''' <summary>
    ''' Redirects to AssetLicenses.aspx without saving the form, so unsaved entries are not kept.
    ''' </summary>
    Protected Sub Licenses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Licenses.Click
        Response.Redirect("AssetLicenses.aspx")
    End Sub
End Class
