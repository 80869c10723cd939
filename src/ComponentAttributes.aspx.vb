Imports ADODB

''' <summary>
''' Lists, creates, edits and deletes the attribute name/value rows in the Attribute table for the
''' component whose ID is in session key RecordLockComponentID. Page_Load fills the
''' predefined-attribute dropdown and loads any attribute picked in the grid (session
''' RecordLockComponentAttributeID). It then calls BindData, which queries through a late-bound COM
''' business object and binds the rows into a paged DataGrid. Grid clicks, saves and clears write
''' state to session and redirect to this page, so the next Page_Load rebuilds from it. Navigation
''' buttons call SaveDirtyData first so RestoreDirtyData can refill the form later, and deleting
''' takes two steps, Delete then Yes or No.
''' </summary>
Public Class ComponentAttributes
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request in a fixed order. Contact logins are sent away first. Empty dropdowns
    ''' are filled next. On a first load only, saved form data is restored and the locked attribute
    ''' is loaded. Then the grid page is set and bound, and last the previously clicked row is
    ''' highlighted again.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Comp As String

        ' Only when tracing is off does a runtime error jump to Error_Redirect, ending the handler
        ' silently; with tracing on, errors surface normally. Every handler below that repeats
        ' this check behaves the same way.
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' Contact and LDAP-Contact logins are sent back to their console page and never use this
        ' editor.
        If Session("LoginType") = "Contact" Or Session("LoginType") = "LDAP-Contact" Then
            Response.Redirect(Session("ConsolePage"))
        End If

        ' ErrorMessage carries a client-side MsgBox script, and the label keeps its text in view
        ' state, so clearing it stops a message from an earlier postback from showing again.
        ErrorMessage.Text = ""

        ' Comp is empty when no component is locked; it is compared with session ComponentID below
        ' and spliced into the record query.
        If Not IsNothing(Session("RecordLockComponentID")) Then
            Comp = Session("RecordLockComponentID")
        Else
            Comp = ""
        End If

        ' Tooltips and translations are set only on the first request; view state carries them
        ' across postbacks.
        If Not Page.IsPostBack Then
            loadtooltip()
        End If

        If Session("Language") <> "English" And Not Page.IsPostBack Then
            Translate()
        End If

        Dim NewData As New Recordset
        ' The list is filled only when it is empty, because on postbacks view state has already
        ' restored it. The blank entry at index 0 is the slot that RestoreDirtyData and Clear_Info
        ' overwrite.
        If Attribute.Items.Count < 1 Then
            Attribute.Items.Clear()
            Attribute.Items.Add(" ")
            Dim bizObject As Object = CreateObject("EasyAccess.biz")
            ' Each distinct predefined attribute name for the Component module becomes both the
            ' text and the value of a list item.
            NewData = bizObject.EASelect("Select Distinct AttributeName FROM PreDefinedAttribute WHERE EAModule = 'Component' ORDER BY AttributeName ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' The EOF check keeps MoveFirst from running on an empty recordset.
            If Not NewData.EOF Then
                NewData.MoveFirst()
                While Not NewData.EOF
                    Attribute.Items.Add(New System.Web.UI.WebControls.ListItem(NewData.Fields("AttributeName").Value, NewData.Fields("AttributeName").Value))
                    NewData.MoveNext()
                End While
            End If
            NewData.Close()
            bizObject = Nothing
        End If

        ' AttributeValue starts with one empty entry and gets real values only in
        ' Attribute_SelectedIndexChanged.
        If AttributeValue.Items.Count < 1 Then
            AttributeValue.Items.Clear()
            AttributeValue.Items.Add("")
        End If

        If Not Page.IsPostBack Then

            ' Saved field values come back only when an asset is in session and the component
            ' stored by SaveDirtyData matches the locked one. For example, ComponentID 42 with
            ' lock 42 restores the values, while 41 with lock 42 does not, so values typed for
            ' another component stay hidden.
            If Not IsNothing(Session("AssetID")) And Session("ComponentID") = Comp Then
                RestoreDirtyData()
            End If

        End If

        Dim objRecordLockComponentAttributeID As Object
        objRecordLockComponentAttributeID = Session("RecordLockComponentAttributeID")
        ' On the first request after a grid click or a save, the chosen attribute is read back
        ' into the edit fields.
        If Not objRecordLockComponentAttributeID Is Nothing And Not Page.IsPostBack Then

            Dim Data As Recordset
            Dim NewComponentAttributesRecord As Object = CreateObject("EasyAccess.biz")
            ' Filters to the locked component and the chosen AttributeID, using the same argument
            ' order as the EAGet calls in BindData.
            Data = NewComponentAttributesRecord.EAget("Attribute", "*", "EAModule = 'Component' AND EAModuleID = " & Comp & " AND AttributeID = " & objRecordLockComponentAttributeID, 99999, "AttributeID", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Data.EOF Then
                ' Each field is copied only when it is not DBNull, so a null column leaves the
                ' control's current text in place.
                If Not IsDBNull(Data.Fields("Attribute").Value) Then NewAttribute.Text = Data.Fields("Attribute").Value
                If Not IsDBNull(Data.Fields("AttributeValue").Value) Then NewAttributeValue.Text = Data.Fields("AttributeValue").Value
                If Not IsDBNull(Data.Fields("AttributeID").Value) Then DBID.Text = Data.Fields("AttributeID").Value
                If Not IsDBNull(Data.Fields("CreateDate").Value) Then SubmitDate.Text = Data.Fields("CreateDate").Value
                If Not IsDBNull(Data.Fields("LastModifiedBy").Value) Then LastModifiedBy.Text = Data.Fields("LastModifiedBy").Value
                If Not IsDBNull(Data.Fields("LastModifiedDate").Value) Then LastModifiedDate.Text = Data.Fields("LastModifiedDate").Value
                If Not IsDBNull(Data.Fields("Submitter").Value) Then Submitter.Text = Data.Fields("Submitter").Value

                ' The Modify caption shows that DBID now holds an existing record, so
                ' SaveAttribute_Click will take its update path.
                SaveAttribute.Text = Application.Item(Session("Language") & " Modify")
            End If
            Data.Close()
            NewComponentAttributesRecord = Nothing

        End If

        If Not IsNothing(Session("CurrentComponent")) Then
            ' Replaces the heading set by Translate with one that names the current component.
            ComponentAttributesLabel.Text = Application.Item(Session("Language") & " Attributes for Component") & " " & Session("CurrentComponent")
        End If

        If Not IsNothing(Session("ComponentAttributesPageIndex")) Then
            ' The stored page index is applied before BindData so the grid shows the page the user
            ' was on; BindData resets it to 0 when there are fewer than 10 rows.
            DataGrid1.CurrentPageIndex = Session("ComponentAttributesPageIndex")
        End If

        ' The grid is bound on every request, postbacks included, because BindData rebuilds its
        ' columns each time.
        BindData()

        If Not IsNothing(Session("HighlightedComponentAttributeID")) Then
            ' The stored value is a row index within the current page, not an attribute ID. If it
            ' points past the rows bound, SelectedItem is Nothing and the colour lines raise an
            ' error, which the tracing rule then handles.
            DataGrid1.SelectedIndex = Session("HighlightedComponentAttributeID")
            DataGrid1.SelectedItem.BackColor = System.Drawing.Color.Gray
            DataGrid1.SelectedItem.ForeColor = System.Drawing.Color.White
        End If

Error_Redirect:

    End Sub

    ''' <summary>
    ''' Each caption is read from Application state under the key "&lt;language&gt; &lt;English
    ''' text&gt;". For example, with language French the Search button reads key "French Search". A
    ''' missing key leaves the caption empty.
    ''' </summary>
    Private Sub Translate()

        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Component.Text = Application.Item(Session("Language") & " Component")
        Asset.Text = Application.Item(Session("Language") & " Asset")
        Attributes.Text = Application.Item(Session("Language") & " Attributes")
        Finances.Text = Application.Item(Session("Language") & " Finances")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Audit.Text = Application.Item(Session("Language") & " Audit")
        ComponentAttributesLabel.Text = Application.Item(Session("Language") & " Component Attributes")
        AttributeLabel.Text = Application.Item(Session("Language") & " Attribute")
        AttributeValueLabel.Text = Application.Item(Session("Language") & " Attribute Value")
        CreateNewAttributeLabel.Text = Application.Item(Session("Language") & " Create New Attribute")
        NewAttributeLabel.Text = Application.Item(Session("Language") & " Attribute")
        ' Label6 gets the same Attribute Value caption as AttributeValueLabel.
        Label6.Text = Application.Item(Session("Language") & " Attribute Value")
        ClearAttribute.Text = Application.Item(Session("Language") & " Clear")
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        CreateNewComponent.Text = Application.Item(Session("Language") & " Create New Component")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        SelectPredefinedAttributeLabel.Text = Application.Item(Session("Language") & " Select Predefined Attributes")


    End Sub

    ''' <summary>
    ''' Sets tooltips only for English; for any other language the controls keep whatever tooltips
    ''' they were declared with.
    ''' </summary>
    Public Sub loadtooltip()
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        If Session("Language") = "English" Then

            'Tooltip values
            AttributeLabel.ToolTip = "Select PreDefined Attribute"
            AttributeValueLabel.ToolTip = "Select  PreDefined Attribute Value"
            NewAttributeValue.ToolTip = "Enter an New Attribute Value"
            NewAttribute.ToolTip = "Enter a New Attribute"
            SaveAttribute.ToolTip = "Click here to save this Attribute"
            ClearAttribute.ToolTip = "Click here to clear out this Attribute"
            DeleteAttribute.ToolTip = "Click here to delete this Attribute"
            SearchButton.ToolTip = "Click here to Search Components"
            Component.ToolTip = "Click here to Create/View Components"
            Asset.ToolTip = "Click here to Add/View the Asset for this Component"
            Finances.ToolTip = "Click here to Add/View/Remove the  Finances for this Component"
            Attachments.ToolTip = "Click here to Add/View/Remove Attachments for this Component"
            Associations.ToolTip = "Click here to Add/View/Remove Associations for this Component"
            Audit.ToolTip = "Click here to View the Audit History for this Component"
        End If
Error_Redirect:
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the old page before this event runs, so this second BindData is
    ''' what shows the new page.
    ''' </summary>
    Private Sub DataGrid1_Paged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' The index is stored so the next request's Page_Load opens the same page.
        Session.Remove("ComponentAttributesPageIndex")
        Session.Add("ComponentAttributesPageIndex", DataGrid1.CurrentPageIndex)
        ' The highlight is dropped because its stored row index belongs to the page being left.
        Session.Remove("HighlightedComponentAttributeID")
        BindData()
    End Sub

    ''' <summary>
    ''' Reacts only to the button column whose CommandName BindData sets to AttributeID_Click.
    ''' </summary>
    Public Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        If e.CommandName = "AttributeID_Click" Then

            Dim strAttributeID As String
            ' DataKeys maps the clicked row's index to its key value, which is used as the
            ' AttributeID to lock.
            strAttributeID = CStr(DataGrid1.DataKeys.Item(e.Item.ItemIndex))

            Session.Remove("HighlightedComponentAttributeID")
            ' Two keys are stored: the row index for highlighting and the attribute ID for
            ' Page_Load to load into the edit fields.
            Session.Add("HighlightedComponentAttributeID", e.Item.ItemIndex)
            Session.Remove("RecordLockComponentAttributeID")
            Session.Add("RecordLockComponentAttributeID", strAttributeID)
            ' Redirecting to this page makes a fresh non-postback request, which is when Page_Load
            ' loads the locked attribute and restores the highlight.
            Response.Redirect("ComponentAttributes.aspx")

        End If
Error_Redirect:
    End Sub

    ''' <summary>
    ''' Builds the filter, fetches up to 9999 rows sorted by Attribute, copies them into a DataSet
    ''' and rebuilds the grid columns. It then binds and updates the page and count labels.
    ''' Page_Load, paging, saving, clearing, deleting and searching all call it.
    ''' </summary>
    Private Sub BindData()

        Dim strSearchCriteria As String

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' A stored search filter is used once and then replaced with the plain component filter.
        ' For example, after Search_Click stores a LIKE filter, the first bind shows only the
        ' matches and the next bind, such as one for paging, shows every attribute of the
        ' component again.
        If Not IsNothing(Session("ComponentAttributeSearchCriteria")) Then
            strSearchCriteria = Session("ComponentAttributeSearchCriteria")
            Session.Remove("ComponentAttributeSearchCriteria")
            Session.Add("ComponentAttributeSearchCriteria", "EAModule = 'Component' AND EAModuleID = " & Session("RecordLockComponentID"))
        Else
            strSearchCriteria = "EAModule = 'Component' AND EAModuleID = " & Session("RecordLockComponentID")
        End If

        Dim Data As New Recordset
        Dim NewAttributeRecord As Object = CreateObject("EasyAccess.biz")
        ' In "Available Attributes" mode the query lists rows whose AttributeID is blank or null,
        ' with no component filter.
        If Session("ShowInDatagrid") = "Available Attributes" Then
            Data = NewAttributeRecord.EAGet("Attribute", "*", "AttributeID = '' or AttributeID is Null", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            Data = NewAttributeRecord.EAGet("Attribute", "*", strSearchCriteria, 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        Dim intRecordCount
        ' The ADO row count is read before the fill and is used as the total in the status label.
        intRecordCount = Data.RecordCount

        Dim objDataAdapter As New System.Data.OleDb.OleDbDataAdapter
        Dim objDataSet As New System.Data.DataSet
        ' OleDbDataAdapter.Fill copies the ADO recordset's rows into a DataTable named Results,
        ' which is Tables(0) below.
        objDataAdapter.Fill(objDataSet, CType(Data, System.Object), "Results")

        ' Columns are cleared and added again on every bind so repeated binds do not stack
        ' duplicate columns.
        DataGrid1.Columns.Clear()
        Dim ButtonC As New ButtonColumn
        ButtonC.HeaderText = Application.Item(Session("Language") & " Attribute_ID")
        ButtonC.DataTextField = "AttributeID"
        ' DataGrid1_Click matches this CommandName to tell attribute clicks apart from other grid
        ' commands.
        ButtonC.CommandName = "AttributeID_Click"
        ButtonC.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonC)

        Dim BC As New BoundColumn
        BC.HeaderText = Application.Item(Session("Language") & " Attribute")
        BC.DataField = "Attribute"
        DataGrid1.Columns.Add(BC)

        Dim BC3 As New BoundColumn
        BC3.HeaderText = Application.Item(Session("Language") & " Attribute Value")
        BC3.DataField = "AttributeValue"
        DataGrid1.Columns.Add(BC3)

        ' Under 10 rows there is only one page at the 10-row page size that the range arithmetic
        ' below also uses, so a stored index beyond it is reset to 0.
        If intRecordCount < 10 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = objDataSet.Tables(0)
        DataGrid1.DataBind()

        ' An empty result hides the grid and the page label and blanks the count.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            ' The page number is shown one-based, so index 0 reads as page 1.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True

            Dim intStartingRecord, intEndingRecord As Integer
            ' For example, page index 2 with 7 rows shown gives a start of 2*10+1 = 21 and an end
            ' of 21+7-1 = 27, displayed as "21-27 Of" the total.
            intStartingRecord = DataGrid1.CurrentPageIndex * 10 + 1
            intEndingRecord = intStartingRecord + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & intStartingRecord & "-" & intEndingRecord & " " & Application.Item(Session("Language") & " Of") & " " & intRecordCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        objDataAdapter.Dispose()
        NewAttributeRecord = Nothing

Error_Redirect:
    End Sub

    'Logout
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' Abandoning the session drops every stored lock, saved field value and page index before
        ' going to login.
        Session.Abandon()
        Response.Redirect("Login.aspx")

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Asks the business object for the server time. If an error is handled, the function falls
    ''' through and returns the default Date value.
    ''' </summary>
    Public Function GetServerTime() As Date

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        Dim Search As Object = CreateObject("EasyAccess.biz")
        Dim D As Date = Search.GetServerTime
        Search = Nothing
        Return D

Error_Redirect:
    End Function

    'MainConsole Click
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' Form values are saved to session before leaving so RestoreDirtyData can refill them when
        ' the user comes back.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

Error_Redirect:
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If
        ' Goes to the component search without saving form values, unlike the other navigation
        ' buttons.
        Response.Redirect("ComponentSearch.aspx")

Error_Redirect:
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ComponentAttachments.aspx")

Error_Redirect:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ComponentAudit.aspx")

Error_Redirect:
    End Sub

    'Change Settings Button clicked
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

Error_Redirect:
    End Sub

    'Component Button clicked
    Private Sub Component_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Component.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("Component.aspx")

Error_Redirect:
    End Sub

    'Asset Button clicked
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ComponentAsset.aspx")

Error_Redirect:
    End Sub

    'Finances Button clicked
    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ComponentFinances.aspx")

Error_Redirect:
    End Sub

    'Associations Button clicked()
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ComponentAssociations.aspx")

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Has no Handles clause. It blanks the edit fields and overwrites the text of the selected
    ''' dropdown items rather than changing which item is selected.
    ''' </summary>
    Private Sub ClearAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If
        NewAttribute.Text = ""
        NewAttributeValue.Text = ""
        DBID.Text = ""
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        Attribute.SelectedItem.Text = ""
        AttributeValue.SelectedItem.Text = ""
Error_Redirect:
    End Sub

    ''' <summary>
    ''' Copies the chosen name into NewAttribute, then refills AttributeValue with that attribute's
    ''' predefined values. Each value item's Value is its PreDefinedAttributeID.
    ''' </summary>
    Private Sub Attribute_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attribute.SelectedIndexChanged

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' A missing LoggedIn key means the session has expired, so the user goes to login with a
        ' timeout flag.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Data As Recordset
        Data = New Recordset

        If Not IsNothing(Attribute.SelectedItem.Text) Then
            Dim tempattribute
            tempattribute = Attribute.SelectedItem.Text
            NewAttribute.Text = Trim(CStr(tempattribute))
            AttributeValue.Items.Clear()
            ' The leading " " entry has a blank value, which AttributeValue_SelectedIndexChanged
            ' recognises once it is trimmed.
            AttributeValue.Items.Add(" ")
            Dim bizObject As Object = CreateObject("EasyAccess.biz")
            ' Single quotes are doubled to fit inside the SQL string literal; for example, a name
            ' O'Brien is sent as O''Brien.
            Data = bizObject.EAget("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Component' AND AttributeName = '" & Replace(Trim(CStr(tempattribute)), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not Data.EOF Then
                While Not Data.EOF
                    AttributeValue.Items.Add(New System.Web.UI.WebControls.ListItem(Data.Fields("AttributeValue").Value, Data.Fields("PreDefinedAttributeID").Value))
                    Data.MoveNext()
                End While
            End If
            Data.Close()
            bizObject = Nothing

            ' A value from the previous attribute no longer applies, so the value box is cleared.
            NewAttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Else
            DBID.Text = ""
            NewAttributeValue.Text = ""
            NewAttribute.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Modify")
            AttributeValue.Items.Clear()
            AttributeValue.Items.Add("")
        End If

Error_Redirect:
    End Sub

    Private Sub AttributeValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttributeValue.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Data As Recordset
        Data = New Recordset

        ' Picking the blank entry (value " " or "") trims to zero length and clears DBID and the
        ' value box, so the next save inserts a new row. Real entries carry a
        ' PreDefinedAttributeID as their value.
        If Not IsNothing(AttributeValue.SelectedItem.Text) And Not Trim(AttributeValue.SelectedItem.Value).Length = 0 Then
            NewAttributeValue.Text = AttributeValue.SelectedItem.Text
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        Else
            DBID.Text = ""
            NewAttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        End If
Error_Redirect:
    End Sub

    ''' <summary>
    ''' Validates the input and builds the column assignments. It then inserts when DBID is empty or
    ''' updates otherwise, rebinds, stores the record ID as the lock and redirects so Page_Load
    ''' shows the saved row.
    ''' </summary>
    Private Sub SaveAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAttribute.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' An attribute name must come from either the dropdown or the text box; the warning is
        ' sent to the browser as a VBScript MsgBox inside ErrorMessage.
        If Trim(Attribute.SelectedItem.Text) = "" And Trim(NewAttribute.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' A missing value shows the same message text as a missing name.
        If Trim(AttributeValue.SelectedItem.Text) = "" And Trim(NewAttributeValue.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please specify an Attribute by either creating a new one or selecting a Predefined Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' The form is saved to session first so its values survive the redirect at the end.
        SaveDirtyData()

        ' Each slot holds a "Column = value" assignment string; only slots 0 to 8 are filled here.
        Dim fieldList(255) As Object
        Dim Data As Recordset
        Data = New Recordset

        ' An empty name is written as an empty string literal, not NULL.
        If Not Trim(NewAttribute.Text).Length = 0 Then
            fieldList(0) = "Attribute = '" & Replace(Trim(NewAttribute.Text), "'", "''") & "'"
        Else
            fieldList(0) = "Attribute = ''"
        End If
        If Not Trim(NewAttributeValue.Text).Length = 0 Then
            fieldList(1) = "AttributeValue = '" & Replace(Trim(NewAttributeValue.Text), "'", "''") & "'"
        Else
            fieldList(1) = "AttributeValue = ''"
        End If
        fieldList(2) = "EAModule = 'Component'"
        ' The component ID from session is written unquoted as a number.
        fieldList(3) = "EAModuleID = " & Session("RecordLockComponentID")
        fieldList(4) = "AgentID = '" & Replace(CStr(Session("LoginID")), "'", "''") + "'"

        ' An empty DBID means no record is loaded, so this branch inserts a new row.
        If DBID.Text = "" Then

            Dim SearchofDuplicate As Object = CreateObject("EasyAccess.biz")
            ' The duplicate check matches the exact trimmed name within this component and runs
            ' only on the insert path.
            Data = SearchofDuplicate.EAGet("Attribute", "*", "Attribute = '" & Replace(Trim(NewAttribute.Text), "'", "''") & "' and EAModule = 'Component' and  EAModuleID = " & Session("RecordLockComponentID"), 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            Dim recordCount
            recordCount = Data.RecordCount
            If recordCount > 0 Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " The Attribute already exists for this Component. Please specify a unique Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Data.Close()
                Exit Sub
            End If
            Data.Close()
            SearchofDuplicate = Nothing

            If DBID.Text = "" Then
                If Not Trim(CStr(System.DateTime.Now)).Length = 0 And IsDate(System.DateTime.Now) Then
                    Dim tempStr2 As String = ""
                    Dim dtNow As Date = System.DateTime.Now
                    ' The timestamp parts are joined without zero padding; for example, day 3 of
                    ' month 3 at 2:05:07 yields "<year>-3-3 2:5:7".
                    tempStr2 = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    fieldList(5) = "CreateDate = '" & Trim(tempStr2) & "'"
                Else
                    fieldList(5) = "CreateDate = NULL"
                End If
            End If

            ' LastModifiedDate is also stamped on insert, so a new row starts with equal create
            ' and modify times.
            If Not Trim(CStr(System.DateTime.Now)).Length = 0 And IsDate(System.DateTime.Now) Then
                Dim tempStr As String = ""
                Dim dtNow As Date = System.DateTime.Now
                tempStr = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                fieldList(6) = "LastModifiedDate = '" & Trim(tempStr) & "'"
            Else
                fieldList(6) = "LastModifiedDate = NULL"
            End If

            If DBID.Text = "" Then
                ' Submitter is written only for a new row and only when the login ID is not blank;
                ' otherwise slot 7 stays unset.
                If Not Trim(CType(Session("LoginID"), String)).Length = 0 Then
                    Dim strSubmitter = Trim(CType(Session("LoginID"), String))
                    fieldList(7) = "Submitter = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
                End If
            End If
            If Not Trim(CStr(Session("LoginID"))).Length = 0 Then
                fieldList(8) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
            End If

            Dim NewComponentAttributesRecord As Object = CreateObject("EasyAccess.biz")
            Dim lngCreatedComponentID As Long
            ' EASave returns the new row's key, which is put into DBID so later saves of this form
            ' update that row.
            lngCreatedComponentID = NewComponentAttributesRecord.EASave("Attribute", "AttributeID", fieldList, Session("LoginType"), Session("LoginID"), Session.SessionID)
            NewComponentAttributesRecord = Nothing
            DBID.Text = lngCreatedComponentID

            'Alert Search
            Dim strAgentID As String
            strAgentID = CStr(Session("LoginID"))

            Dim SearchParameters As Object = CreateObject("EasyAccess.biz")
            Dim blnReturn As Boolean
            ' After an insert, the business object is asked to check notification criteria for the
            ' new attribute ID and the current agent.
            blnReturn = SearchParameters.CheckNotificationCriteria(DBID.Text, strAgentID, "Attribute", Session("LoginType"), Session("LoginID"), Session.SessionID)
            SearchParameters = Nothing

        Else
            Dim lngDBID As Long
            ' CLng raises an error for non-numeric DBID text, which the tracing rule handles.
            lngDBID = CLng(DBID.Text)
            Dim strDBID As String
            strDBID = "AttributeID = " & lngDBID
            Dim strAgentID As String
            strAgentID = CStr(Session("LoginID"))
            Dim NewComponentAttributesRecord As Object = CreateObject("EasyAccess.biz")
            Dim lngCreatedComponentID As Long
            ' The update is addressed by AttributeID with the login ID as agent. On this path
            ' fieldList holds only slots 0 to 4, so the create and modify stamps are not
            ' rewritten.
            lngCreatedComponentID = NewComponentAttributesRecord.EAUpdate(lngDBID, "Attribute", strDBID, strAgentID, fieldList, Session("LoginType"), Session("LoginID"), Session.SessionID)
            NewComponentAttributesRecord = Nothing
        End If
        SaveAttribute.Text = Application.Item(Session("Language") & " Modify")

        BindData()
        ' The lock now points at the saved row, so after the redirect Page_Load loads it back into
        ' the edit fields.
        Session.Remove("RecordLockComponentAttributeID")
        Session.Add("RecordLockComponentAttributeID", DBID.Text)
        Session.Remove("RecordLockComponentAttributeIDTryAndGetLock")
        ' The TryAndGetLock key is set to the same record ID.
        Session.Add("RecordLockComponentAttributeIDTryAndGetLock", DBID.Text)

        Response.Redirect("ComponentAttributes.aspx")

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Clears the saved session values and the form. Clear_Info ends by redirecting to this page,
    ''' which starts a fresh request.
    ''' </summary>
    Private Sub ClearAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttribute.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ClearDirtyData()
        Clear_Info()
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        BindData()

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Blanks the index-0 dropdown entries rather than removing them, resets selections and fields,
    ''' and re-enables Save. It also disables Yes and No, resets the stored page index to 0 and
    ''' redirects.
    ''' </summary>
    Private Sub Clear_Info()
        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If
        DBID.Text = ""
        ' Item 0 is the blank entry Page_Load adds; RestoreDirtyData may have written saved text
        ' into it, so it is blanked here.
        Attribute.Items.Item(0).Text = ""
        Attribute.Items.Item(0).Value = ""
        Attribute.SelectedIndex = 0
        AttributeValue.Items.Item(0).Text = ""
        AttributeValue.Items.Item(0).Value = ""
        AttributeValue.SelectedIndex = 0
        NewAttribute.Text = ""
        NewAttributeValue.Text = ""
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        SaveAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        ' The highlight row index is dropped because the grid goes back to page 0.
        Session.Remove("HighlightedComponentAttributeID")
        Session.Remove("ComponentAttributesPageIndex")
        Session.Add("ComponentAttributesPageIndex", 0)

        Response.Redirect("ComponentAttributes.aspx")

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Copies every non-blank form field into its own session key. A blank field leaves any older
    ''' saved key untouched, so a stale value can remain until ClearDirtyData runs.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' ComponentID records which component the saved values belong to; Page_Load compares it
        ' with RecordLockComponentID before restoring.
        If Not IsNothing(Session("RecordLockComponentID")) Then
            Session.Remove("ComponentID")
            Session.Add("ComponentID", Session("RecordLockComponentID"))
        End If

        If Not Trim(DBID.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_DBID")
            Session.Add("ComponentAttributes_DBID", DBID.Text)
        End If
        If Not Trim(Attribute.SelectedItem.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_Attribute_Text")
            Session.Add("ComponentAttributes_Attribute_Text", Attribute.SelectedItem.Text)
        End If
        If Not Trim(AttributeValue.SelectedItem.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_AttributeValue_Text")
            Session.Add("ComponentAttributes_AttributeValue_Text", AttributeValue.SelectedItem.Text)
        End If
        If Not Trim(NewAttribute.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_NewAttribute")
            Session.Add("ComponentAttributes_NewAttribute", NewAttribute.Text)
        End If
        If Not Trim(NewAttributeValue.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_NewAttributeValue")
            Session.Add("ComponentAttributes_NewAttributeValue", NewAttributeValue.Text)
        End If
        If Not Trim(SubmitDate.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_SubmitDate")
            Session.Add("ComponentAttributes_SubmitDate", SubmitDate.Text)
        End If
        If Not Trim(Submitter.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_Submitter")
            Session.Add("ComponentAttributes_Submitter", Submitter.Text)
        End If
        If Not Trim(LastModifiedDate.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_LastModifiedDate")
            Session.Add("ComponentAttributes_LastModifiedDate", LastModifiedDate.Text)
        End If
        If Not Trim(LastModifiedBy.Text).Length = 0 Then
            Session.Remove("ComponentAttributes_LastModifiedBy")
            Session.Add("ComponentAttributes_LastModifiedBy", LastModifiedBy.Text)
        End If

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Each value is restored only when its key exists. Dropdown text is restored by overwriting
    ''' item 0's text, not by selecting a matching item.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        If Not IsNothing(Session("ComponentAttributes_DBID")) Then DBID.Text = Session("ComponentAttributes_DBID")
        If Not IsNothing(Session("ComponentAttributes_Attribute_Text")) Then Attribute.Items(0).Text = Session("ComponentAttributes_Attribute_Text")
        If Not IsNothing(Session("ComponentAttributes_AttributeValue_Text")) Then AttributeValue.Items(0).Text = Session("ComponentAttributes_AttributeValue_Text")
        If Not IsNothing(Session("ComponentAttributes_NewAttribute")) Then NewAttribute.Text = Session("ComponentAttributes_NewAttribute")
        If Not IsNothing(Session("ComponentAttributes_NewAttributeValue")) Then NewAttributeValue.Text = Session("ComponentAttributes_NewAttributeValue")
        If Not IsNothing(Session("ComponentAttributes_Submitter")) Then Submitter.Text = Session("ComponentAttributes_Submitter")
        If Not IsNothing(Session("ComponentAttributes_SubmitDate")) Then SubmitDate.Text = Session("ComponentAttributes_SubmitDate")
        If Not IsNothing(Session("ComponentAttributes_LastModifiedDate")) Then LastModifiedDate.Text = Session("ComponentAttributes_LastModifiedDate")
        If Not IsNothing(Session("ComponentAttributes_LastModifiedBy")) Then LastModifiedBy.Text = Session("ComponentAttributes_LastModifiedBy")

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Removes the saved field keys, the component marker, the highlight and the attribute lock.
    ''' The page index and search criteria are left as they are.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        Session.Remove("ComponentID")
        Session.Remove("ComponentAttributes_AttributeID")
        Session.Remove("ComponentAttributes_DBID")
        Session.Remove("ComponentAttributes_Attribute_Text")
        Session.Remove("ComponentAttributes_AttributeValue_Text")
        Session.Remove("ComponentAttributes_NewAttribute")
        Session.Remove("ComponentAttributes_NewAttributeValue")
        Session.Remove("RecordlockComponentAttributeID")
        Session.Remove("HighlightedComponentAttributeID")
        Session.Remove("ComponentAttributes_Submitter")
        Session.Remove("ComponentAttributes_SubmitDate")
        Session.Remove("ComponentAttributes_LastModifiedDate")
        Session.Remove("ComponentAttributes_LastModifiedBy")

Error_Redirect:
    End Sub

    'Change PassWord Button clicked
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

Error_Redirect:
    End Sub

    'Start New Component
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' The component lock is removed before SaveDirtyData, so SaveDirtyData does not refresh
        ' ComponentID on this path.
        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordLockComponentID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        ' StartNewComponent is set to "True" before redirecting to Component.aspx.
        Session.Add("StartNewComponent", "True")

        SaveDirtyData()
        Response.Redirect("Component.aspx")

Error_Redirect:
    End Sub

    'Start New Asset
    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' Saved attribute values are discarded and the asset lock and highlight are cleared before
        ' the new-asset flags are set.
        ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordLockAssetID")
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

        Component.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordLockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")

Error_Redirect:
    End Sub

    ''' <summary>
    ''' This is the first of two delete steps. It asks for confirmation by changing the caption and
    ''' enabling Yes and No, and DeleteAttribute is disabled until one of them is clicked.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAttribute.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' A record must already be loaded into DBID before deletion is offered.
        If IsNothing(DBID.Text) Or Trim(DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select an Attribute to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        DeleteAttribute.Text = Application.Item(Session("Language") & " Are you sure?")
        DeleteAttribute.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

Error_Redirect:
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        ' Cancels the confirmation and puts the Delete button back to its normal state.
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Deletes the loaded attribute, reloads the attribute names, clears the session and form,
    ''' rebinds, and resets the delete controls.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Message As String
        Dim Data As Recordset
        Dim strSearchCriteria As String
        Data = New Recordset
        ' Val turns non-numeric text into 0 before CLng; for example, an empty DBID gives
        ' "AttributeID = 0".
        strSearchCriteria = "AttributeID = " & CLng(Val(DBID.Text))

        Dim Search As Object = CreateObject("EasyAccess.biz")
        Message = Search.EADelete("Attribute", strSearchCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        Search = Nothing

        AttributeValue.Items.Clear()
        AttributeValue.Items.Add(" ")
        Dim bizObject As Object = CreateObject("EasyAccess.biz")
        ' Appends, after the existing items, the distinct attribute names still stored for this
        ' component.
        Data = bizObject.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Component' AND EAModuleID = " & Session("RecordLockComponentID") & " ORDER BY Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If Not Data.EOF Then
            Data.MoveFirst()
            While Not Data.EOF
                Attribute.Items.Add(New System.Web.UI.WebControls.ListItem(Data.Fields("Attribute").Value, Data.Fields("Attribute").Value))
                Data.MoveNext()
            End While
        End If
        Data.Close()
        bizObject = Nothing

        ClearDirtyData()
        ' Clear_Info redirects to this page, which starts a fresh request.
        Clear_Info()
        BindData()
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")

        Session.Remove("HighlightedComponentAttributeID")
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

Error_Redirect:
    End Sub

    ''' <summary>
    ''' Builds a filter scoped to the locked component, adds LIKE conditions for any typed name or
    ''' value, stores it for BindData and binds.
    ''' </summary>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Error_Redirect
        End If

        Dim strSearchCriteria As String
        Dim strOperator As String

        strSearchCriteria = "EAModule = 'Component' AND EAModuleID = " & Session("RecordLockComponentID")
        strOperator = " And "

        ' For example, a locked component 42 with the name "Col" typed gives "EAModule =
        ' 'Component' AND EAModuleID = 42 And Attribute LIKE '%Col%'".
        If Not Trim(NewAttribute.Text).Length = 0 Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "Attribute LIKE '%" & Replace(Trim(NewAttribute.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strOperator & "Attribute LIKE '%" & Replace(Trim(NewAttribute.Text), "'", "''") & "%'"
            End If
        End If

        If Not Trim(NewAttributeValue.Text).Length = 0 Then
            If strSearchCriteria = "" Then
                strSearchCriteria = "AttributeValue LIKE '%" & Replace(Trim(NewAttributeValue.Text), "'", "''") & "%'"
            Else
                strSearchCriteria = strSearchCriteria & strOperator & "AttributeValue LIKE '%" & Replace(Trim(NewAttributeValue.Text), "'", "''") & "%'"
            End If
        End If

        If strSearchCriteria = "" Then
            strSearchCriteria = "EAModule = 'Component' AND EAModuleID = " & Session("RecordLockComponentID")
        End If

        Session.Remove("ComponentAttributeSearchCriteria")
        ' BindData reads this key once and then resets it to the plain component filter.
        Session.Add("ComponentAttributeSearchCriteria", strSearchCriteria)

        BindData()

Error_Redirect:
    End Sub

    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetConsole.Click
        ' Leaves for the asset console without saving form values and without the tracing error
        ' handler.
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
