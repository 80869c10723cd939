' Code-behind for the asset attributes page: choosing an attribute name fills a second list with
' its predefined values, and choosing a value copies it into the value text box. Clearing resets
' the form, session paging and highlighting, then redirects back to the page, while BindData
' rebuilds the grid of attributes for the locked asset with its paging labels. Handlers share
' session values (Tracing, LoggedIn, Language, RecordLockAssetID, search criteria, page index) and
' read localized captions from Application using keys shaped like the language name, a space, then
' the text, e.g. "English Save".
Imports System.Web.UI.WebControls

Partial Public Class AssetAttributes
    Inherits System.Web.UI.Page

    'This is for the Data Update/Save

    Private Sub AttributesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesList.SelectedIndexChanged
        ' When tracing is off, any runtime error jumps to the ErrorHandler label at the end of the
        ' sub, so the handler quietly stops; when it is on, errors propagate. Normal execution
        ' also falls through to that label.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset
        Dim objBiz As Object

        ' Only a non-blank value loads values; the placeholder entry has a blank value and takes
        ' the Else branch, which resets the form instead.
        If Not IsNothing(AttributesList.SelectedItem.Text) And Not Trim(AttributesList.SelectedItem.Value).Length = 0 Then
            Dim strNewValue
            Dim strNewDisplayName

            strNewValue = AttributesList.SelectedItem.Value
            strNewDisplayName = AttributesList.SelectedItem.Text
            Attribute.Text = Trim(strNewDisplayName)

            'Now populate the second listbox with the correct values based on the attribute chosen
            ValuesList.Items.Clear()
            ' A single space as first entry means selecting it later trims to length 0, so
            ' ValuesList_SelectedIndexChanged treats it as "no value".
            ValuesList.Items.Add(" ")


            ' Late-bound object created by ProgID; here EAGet hands back an ADODB recordset, which
            ' the loop reads row by row.
            objBiz = CreateObject("EasyAccess.biz")
            ' Arguments are table, columns, filter, row limit, sort column and login details.
            ' Single quotes are doubled so the name stays inside its SQL literal, e.g. O'Brien
            ' becomes O''Brien.
            rst = objBiz.EAGet("PreDefinedAttribute", "PreDefinedAttributeID, AttributeValue", "EAModule = 'Asset' AND AttributeName = '" & Replace(Trim(strNewValue), "'", "''") & "'", 99999, "AttributeValue", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If Not rst.EOF Then
                Do While rst.EOF = False
                    ' Each item shows the predefined value as text and keeps its
                    ' PreDefinedAttributeID as the item value.
                    ValuesList.Items.Add(New System.Web.UI.WebControls.ListItem(CStr(rst.Fields("AttributeValue").Value), CStr(rst.Fields("PreDefinedAttributeID").Value)))

                    rst.MoveNext()
                Loop
            End If
            Call rst.Close()
            objBiz = Nothing

            'let's clear out the displayed info.on this screen so they don't save into the wrong row
            AttributeValue.Text = "" 'this should be empty

            ' Button text is reset to the localized Save caption.
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")

        Else
            ' With nothing chosen, the record id, both text boxes and the values list are emptied
            ' so nothing stale can be saved.
            DBID.Text = ""
            AttributeValue.Text = ""
            Attribute.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
            ValuesList.Items.Clear()
            ValuesList.Items.Add("")
        End If

ErrorHandler:
        ' Closes the recordset only if an error left it open; on the normal path it was already
        ' closed, and the state check prevents a second Close.
        If Not rst Is Nothing AndAlso rst.State <> ADODB.ObjectStateEnum.adStateClosed Then rst.Close()
    End Sub

    Private Sub ValuesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValuesList.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset

        ' Copies the chosen predefined value's text into the value box; the blank first entry
        ' clears it and the record id instead.
        If Not IsNothing(ValuesList.SelectedItem.Text) And Not Trim(ValuesList.SelectedItem.Value).Length = 0 Then
            AttributeValue.Text = ValuesList.SelectedItem.Text
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")

        Else
            DBID.Text = ""
            AttributeValue.Text = ""
            SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        End If
ErrorHandler:
    End Sub

    Private Sub ClearAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAttributes.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ClearDirtyData()
        Call Clear_Info()
        ' Unbinding and hiding the grid and labels leaves no search results on screen.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
ErrorHandler:
    End Sub

    Private Sub Clear_Info()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        DBID.Text = ""
        ' Blanks the first entry of each list and selects it, so both lists show an empty choice;
        ' each list must hold at least one item.
        AttributesList.Items(0).Text = ""
        AttributesList.Items(0).Value = ""
        AttributesList.SelectedIndex = 0
        ValuesList.Items(0).Text = ""
        ValuesList.Items(0).Value = ""
        ValuesList.SelectedIndex = 0
        Attribute.Text = ""
        AttributeValue.Text = ""
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")

        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        ' Delete and its Yes/No confirmation stay disabled until a record is loaded again.
        DeleteAttribute.Enabled = False
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        No.Enabled = False
        Yes.Enabled = False

        'Let's get rid of the highlighting
        Session.Remove("HighlightedAssetAttributeID")

        'Let's always go back to page 1 of the datagrid 
        Session.Remove("AssetAttributesPageIndex")
        ' Stores page index 0 so the next bind starts on the first grid page.
        Session.Add("AssetAttributesPageIndex", 0)

        SaveAttribute.Enabled = True

        ' Reloads the page so the next request starts from the reset session values.
        Response.Redirect("AssetAttributes.aspx")

ErrorHandler:
    End Sub


    Sub LoadToolTips()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ' Only English tooltips are set; other languages keep whatever tooltips the controls
        ' already have.
        If Session("Language") = "English" Then
            SearchButton.ToolTip = "Click Here to search Assets"
            Asset.ToolTip = "Click Here to Create/View Assets"
            Components.ToolTip = "Click Here to View Components for this Asset"
            Attributes.ToolTip = "Click Here to Create/View Attributes for this Asset"
            Finances.ToolTip = "Click Here to View Finances for this Asset"
            Schedule.ToolTip = "Click Here to View Schedule for this Asset"
            Associations.ToolTip = "Click Here to Create/View Asset Associations"
            Attachments.ToolTip = "Click Here to Add/View  Asset Attachments"
            Audit.ToolTip = "Click Here to View Audit Assets"

            Attribute.ToolTip = "Enter in an Attribute"
            AttributeValue.ToolTip = "Enter in an Attribute Value"
            SaveAttribute.ToolTip = "Click here to save the Attribute"
            ClearAttributes.ToolTip = "Click here to clear the Attribute"
            DeleteAttribute.ToolTip = "Click here to delete the Attribute"
        End If
ErrorHandler:
    End Sub

    Public Sub BindData() 'This handles the non-paging related function, such as initial load, sorting, etc....

        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        Dim strSearchCriteria As String

        ' A stored search criteria is used for this bind only, then replaced by the default filter
        ' for the locked asset, so later binds (paging, sorting) show all attributes of that
        ' asset.
        If Not IsNothing(Session("AttributeSearchCriteria")) Then
            strSearchCriteria = Session("AttributeSearchCriteria")
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Asset' AND EAModuleID = " & Session("RecordLockAssetID"))
        Else
            strSearchCriteria = "EAModule = 'Asset' AND EAModuleID = " & Session("RecordLockAssetID")
        End If

        Dim dsLocal As New DataSet
        ' A different ProgID from the one in AttributesList_SelectedIndexChanged; its EAGet
        ' returns a DataSet, read through Tables(0).
        Dim objBiz As Object = CreateObject("BizClass.NET")
        Dim intCount
        If Session("ShowInDatagrid") = "Available Attributes" Then
            ' In "Available Attributes" mode the search criteria are ignored and only rows with an
            ' empty or null AttributeID are fetched.
            dsLocal = objBiz.EAGet("Attribute", "*", "AttributeID = '' or AttributeID is Null", 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            dsLocal = objBiz.EAGet("Attribute", "*", strSearchCriteria, 9999, "Attribute Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        intCount = dsLocal.Tables(0).Rows.Count

        ' Columns are rebuilt on every bind, so repeated binds don't add duplicate columns.
        DataGrid1.Columns.Clear()

        'Create hyperlink column
        Dim ButtonColumn As New ButtonColumn
        ButtonColumn.HeaderText = Application.Item(Session("Language") & " Attribute_ID")
        ButtonColumn.DataTextField = "AttributeID"
        ' Clicks on this column raise an item command named AttributeID_Click.
        ButtonColumn.CommandName = "AttributeID_Click"
        ButtonColumn.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(ButtonColumn)

        Dim boundColumn2 As New BoundColumn
        boundColumn2.HeaderText = Application.Item(Session("Language") & " Attribute")
        boundColumn2.DataField = "Attribute"
        DataGrid1.Columns.Add(boundColumn2)

        Dim boundColumn3 As New BoundColumn
        boundColumn3.HeaderText = Application.Item(Session("Language") & " Attribute Value")
        boundColumn3.DataField = "AttributeValue"
        DataGrid1.Columns.Add(boundColumn3)


        ' The 20 here and in the count below must match the grid's page size. With fewer rows than
        ' one page, or when a stored page index points past the last page, it is reset.
        If intCount < 20 Or DataGrid1.CurrentPageIndex * 20 >= intCount Then
            DataGrid1.CurrentPageIndex = 0
        End If
        DataGrid1.DataSource = dsLocal.Tables(0)
        DataGrid1.DataBind()
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            ' Page numbers are shown 1-based, e.g. index 0 of 3 pages reads "Viewing Page 1 Of 3"
            ' in English.
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            Dim varStartNum, varStopNum As Integer
            ' First row number on the page: index 2 gives (3*20)-19 = 41; with 5 rows showing, the
            ' stop number is 45, so the label reads "41-45 Of 45".
            varStartNum = (((DataGrid1.CurrentPageIndex + 1) * 20) - 19)
            varStopNum = varStartNum + DataGrid1.Items.Count - 1
            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & varStartNum & "-" & varStopNum & " " & Application.Item(Session("Language") & " Of") & " " & intCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If
        ' The DataSet and the business object are released once the grid has bound.
        dsLocal.Dispose()
        objBiz = Nothing
ErrorHandler:
    End Sub

End Class
