Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class IncidentAttributes
    Inherits System.Web.UI.Page


    Private Sub Clear_Info()

        ' Errors are trapped only when tracing is "False"; a failure then jumps to Err_Handler and
        ' skips the rest of the reset, including the redirect.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        DBID.Text = ""
        ' Only the first item of each list is blanked and selected, and the other items stay. Each
        ' list must hold at least one item, or this line raises an error.
        AttributesList.Items.Item(0).Text = ""
        AttributesList.Items.Item(0).Value = ""
        AttributesList.SelectedIndex = 0
        ValuesList.Items.Item(0).Text = ""
        ValuesList.Items.Item(0).Value = ""
        ValuesList.SelectedIndex = 0
        Attribute.Text = ""
        AttributeValueTextBox.Text = ""
        SaveAttribute.Text = Application.Item(Session("Language") & " Save")
        SubmitDate.Text = ""
        Submitter.Text = ""
        LastModifiedBy.Text = ""
        LastModifiedDate.Text = ""
        ' With no record selected, nothing can be deleted, so the delete button and its Yes/No
        ' confirmation are disabled.
        DeleteAttribute.Enabled = False
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        No.Enabled = False
        Yes.Enabled = False

        ' These session keys drive which row is highlighted, which grid page opens and which
        ' attribute is locked. Removing them and setting the page index to 0 makes the reloaded
        ' page start with no selection.
        Session.Remove("HighlightedIncidentAttributeID")
        'reset page index to 0 on appStates var
        Session.Remove("IncidentAttributesPageIndex")
        Session.Add("IncidentAttributesPageIndex", 0)
        Session.Remove("RecordLockIncidentAttributeID")
        Session.Remove("RecordLockIncidentAttributeIDTryAndGetLock")

        SaveAttribute.Enabled = True

        ' The redirect reloads the page so it is rebuilt from the session state cleared above.
        Response.Redirect("IncidentAttributes.aspx")
Err_Handler:

    End Sub
    Public Sub LoadToolTips()


        ' Tooltips are set only for English, so every other language leaves them unset.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        'Get the ToolTips for the fields
        If Session("Language") = "English" Then
            Attributes.ToolTip = "Click Here to Create/View Attributes for this Asset"
            Attribute.ToolTip = "Enter in an Attribute"
            AttributeValueTextBox.ToolTip = "Enter in an Attribute Value"
            SaveAttribute.ToolTip = "Click here to save the Attribute"
            ClearAttributes.ToolTip = "Click here to clear the Attribute"
            DeleteAttribute.ToolTip = "Click here to delete the Attribute"
        End If


Err_Handler:

    End Sub

    '*** Call This Routine to Databind
    Public Sub BindData()
        ' Fetches the rows to show, rebuilds the grid columns, binds, then fills the page and
        ' count labels. Other handlers call it after any change to the incident's attributes.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler


        'Run Error Roututine ONLY If NO Session Vars
        Dim strTempSrchStmnt As String
        ' A stored search criteria is used for this bind only and is then replaced with the
        ' default filter for the locked incident. Without a stored criteria, the same default
        ' filter is used directly.
        If IsNothing(Session("AttributeSearchCriteria")) = False Then
            strTempSrchStmnt = Session("AttributeSearchCriteria")
            'Remove Session var containing the data
            Session.Remove("AttributeSearchCriteria")
            Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockIncidentID"))
        Else
            strTempSrchStmnt = "EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockIncidentID")
        End If


        Dim objBizSearch = CreateObject("BizClass.NET")
        Dim ds As DataSet

        ' In "Available Attributes" mode, the incident filter is ignored and only rows whose
        ' AttributeID is empty or null are listed.
        If Session("ShowInDatagrid") = "Available Attributes" Then
            ds = objBizSearch.EAGet("Attribute", "AttributeID, Attribute, AttributeValue", "AttributeID = '' or AttributeID is Null", 9999, "AttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            ds = objBizSearch.EAGet("Attribute", "AttributeID, Attribute, AttributeValue", strTempSrchStmnt, 9999, "AttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        ' The count covers every fetched row across all pages, capped at 9999 by the query above.
        Dim numrows = ds.Tables(0).Rows.Count()

        'Create the column(s)
        'Clear Columns first
        DataGrid1.Columns.Clear()

        ''Create Buttoncolumn
        Dim linkCol1 As New ButtonColumn
        ' Columns are rebuilt on every bind. The command name set here is what DataGrid1_Click
        ' checks to tell an ID click from other grid commands.
        linkCol1.HeaderText = "Unique ID"
        linkCol1.DataTextField = "AttributeID"
        linkCol1.CommandName = "AttributeID_Click"
        linkCol1.ItemStyle.ForeColor = Drawing.Color.Blue
        DataGrid1.Columns.Add(linkCol1)


        'Create BoundColumn
        Dim bndcol2 As New BoundColumn()
        bndcol2.HeaderText = "Request Field"
        bndcol2.DataField = "Attribute"
        DataGrid1.Columns.Add(bndcol2)

        'Create BoundColumn
        Dim bndcol3 As New BoundColumn()
        bndcol3.HeaderText = "Request Field Value"
        bndcol3.DataField = "AttributeValue"
        DataGrid1.Columns.Add(bndcol3)

        ' The code treats 20 rows as one page here and in the label maths below. Fewer than 20
        ' rows fit on the first page, so a stale higher page index is reset to 0.
        If numrows < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = ds.Tables(0)
        DataGrid1.DataBind()


        ' An empty result hides the grid and page label and blanks the count.
        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False
            DataGrid1.Visible = False
            NumFoundLabel.Text = ""
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & (DataGrid1.CurrentPageIndex + 1) & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = Drawing.Color.White
            DataGrid1.Visible = True

            'We need to figure out what records we are showing
            Dim ShowRecordsStart As Integer
            Dim ShowRecordsEnd As Integer
            ' The first and last row numbers shown come from the page index and the rows on this
            ' page. For example, page index 2 gives (3*20)-19 = 41 as the start; with 7 rows on
            ' that page the end is 47, so the label reads "41-47 Of" the total.
            ShowRecordsStart = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            ShowRecordsEnd = ShowRecordsStart + DataGrid1.Items.Count - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & ShowRecordsStart & "-" & ShowRecordsEnd & " " & Application.Item(Session("Language") & " Of") & " " & numrows
            NumFoundLabel.ForeColor = Drawing.Color.White
        End If

        'Close the recordset
        ds.Dispose()
        'Close the connection
        objBizSearch = Nothing
Err_Handler:

    End Sub

    Private Sub ModifyAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Checks the form, builds the field list, updates the row whose ID is in DBID, then
        ' rebuilds the attribute dropdown, clears the form and rebinds the grid.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        Dim values(255) As Object

        'Make sure Attribute is not blank
        If Len(Trim(Attribute.Text)) = 0 Then
            ' Messages are returned as a client-side VBScript MsgBox written into the ErrorMessage
            ' label, and the handler stops without saving.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                                Application.Item(Session("Language") & " Please Either Select Or Enter an Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'Make sure Attribute Value is not blank
        If Len(Trim(AttributeValueTextBox.Text)) = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                                Application.Item(Session("Language") & " A Value must be associated with the Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'If the value and the attribute are both unchanged, stop here
        If Trim(AttributeValueTextBox.Text) = ValuesList.SelectedItem.Text And Trim(Attribute.Text) = Trim(AttributesList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                                Application.Item(Session("Language") & " This Record Already Exists.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        'Set values for each field

        'Double up ' in text
        If Len(Trim(Attribute.Text)) <> 0 Then
            ' Single quotes are doubled so the typed text stays inside the quoted literal of the
            ' field assignment.
            values(0) = "Attribute = '" & Replace(Trim(Attribute.Text), "'", "''") & "'"
        Else
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                                Application.Item(Session("Language") & " Please Either Select Or Enter an Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Len(Trim(AttributeValueTextBox.Text)) <> 0 Then
            values(1) = "AttributeValue = '" & Replace(Trim(AttributeValueTextBox.Text), "'", "''") & "'"
        Else
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & _
                                Application.Item(Session("Language") & " Please Select an Attribute Value to Modify.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        values(2) = "EAModule = 'Incident'"
        ' This key differs in case from "RecordLockIncidentID" used elsewhere, but ASP.NET session
        ' keys are case-insensitive, so both read the same entry.
        values(3) = "EAModuleID = " & Session("RecordlockIncidentID")

        If Len(Trim(Date.Now)) <> 0 And IsDate(Date.Now) Then
            Dim strTemp As String = ""
            Dim dtNow As Date = Date.Now
            ' Date parts are joined without zero-padding; a minute of 7 appears as ":7" rather
            ' than ":07".
            strTemp = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            values(4) = "LastModifiedDate = '" & Trim(strTemp) & "'"
        Else
            values(4) = "LastModifiedDate = NULL"
        End If

        ' With a blank login, slot 5 stays empty and no LastModifiedBy assignment is sent.
        If Len(Trim(Session("LoginID"))) <> 0 Then
            values(5) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If


        Dim criteria As String
        Dim sql As Long
        Dim newDBID As Long

        ' DBID must hold a numeric ID. A blank or non-numeric value makes CLng fail, so the update
        ' is never sent.
        criteria = "AttributeID = " & Trim(DBID.Text)
        sql = CLng(DBID.Text)
        Dim objBizUpdate = CreateObject("BizClass.NET")
        newDBID = objBizUpdate.EAUpdate(sql, "Attribute", criteria, Session("LoginID"), values, Session("LoginType"), Session("LoginID"), Session.SessionID)
        objBizUpdate = Nothing

        DBID.Text = newDBID
        ' The dropdown is rebuilt from the distinct attribute names on this incident, behind a
        ' leading blank entry. Each item uses the name as both text and value.
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")

        'Populate Attributes dropdown
        Dim objBizSearch = CreateObject("BizClass.NET")
        Dim ds As DataSet = objBizSearch.EASelect("Select Distinct Attribute " & _
            "FROM Attribute WHERE EAModule = 'Incident' AND EAModuleID = " & Session("RecordLockIncidentID") & " ORDER BY Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)

        Dim dr As DataRow
        For Each dr In ds.Tables(0).Rows
            AttributesList.Items.Add(New ListItem(dr.Item("Attribute").ToString, dr.Item("Attribute").ToString))

        Next
        ds.Dispose()
        objBizSearch = Nothing

        'Empty out ValuesList
        ValuesList.Items.Clear()
        ValuesList.Items.Add("")

        'Clear Attributes and AttributeValue textboxes
        Attribute.Text = ""
        AttributeValueTextBox.Text = ""
        DBID.Text = ""

        '''''''''''''''''''''''''''''''''''
        'Run Find Request
        '''''''''''''''''''''''''''''''''''

        'Delete Old Session Variable
        Session.Remove("AttributeSearchCriteria")


        'Set search critaria - Attribute routine
        'Store values into session
        If IsNothing(Session("RecordlockIncidentID")) = False Then
            Session.Add("AttributeSearchCriteria", "EAModule = 'Incident' AND EAModuleID = " & Session("RecordlockIncidentID"))
        Else
            Session.Add("AttributeSearchCriteria", "EAModule = 'Incident'")
        End If
        'Rebind the Attribute Datagrid
        BindData()




Err_Handler:
    End Sub
    Private Sub SaveDirtyData()

        ' Copies the current form state into session keys, so RestoreDirtyData can refill the form
        ' after a page change. Each key is removed and re-added, which overwrites any earlier
        ' value.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        'Save the Incident ID
        'Save Incident ID if it exists (not sure this is required)
        If IsNothing(Session("RecordLockIncidentID")) = False Then
            'If a value already exists it must be removed first, then added
            Session.Remove("IncidentID")
            Session.Add("IncidentID", Session("RecordLockIncidentID"))
        End If

        'Save Text For Each Field
        If Len(Trim(DBID.Text)) <> 0 Then
            'If a value already exists it must be removed first, then added
            Session.Remove("IncidentAttributes_DBID")
            Session.Add("IncidentAttributes_DBID", DBID.Text)
        End If

        ' Only non-blank fields are stored. A field left blank keeps whatever value an earlier
        ' call stored under its key.
        If Len(Trim(AttributesList.SelectedItem.Text)) <> 0 Then
            'If a value already exists it must be removed first, then added
            Session.Remove("IncidentAttributes_AttributesList_Text")
            Session.Add("IncidentAttributes_AttributesList_Text", AttributesList.SelectedItem.Text)
            Session.Remove("IncidentAttributes_AttributesList_Value")
            Session.Add("IncidentAttributes_AttributesList_Value", AttributesList.SelectedItem.Value)
        End If

        If Len(Trim(ValuesList.SelectedItem.Text)) <> 0 Then
            'If a value already exists it must be removed first, then added
            Session.Remove("IncidentAttributes_ValuesList_Text")
            Session.Add("IncidentAttributes_ValuesList_Text", ValuesList.SelectedItem.Text)
            Session.Remove("IncidentAttributes_ValuesList_Value")
            Session.Add("IncidentAttributes_ValuesList_Value", ValuesList.SelectedItem.Value)
        End If

        If Len(Trim(Attribute.Text)) <> 0 Then
            'If a value already exists it must be removed first, then added
            Session.Remove("IncidentAttributes_Attribute")
            Session.Add("IncidentAttributes_Attribute", Attribute.Text)
        End If

Err_Handler:

    End Sub
    Private Sub RestoreDirtyData()
        ' Restored list text and value are written into the first item of each list rather than
        ' selecting a matching item. Each list needs at least one item, and both the text and
        ' value keys must exist.
        If Session("Tracing") = "False" Then On Error GoTo Err_Handler

        'DBID
        If IsNothing(Session("IncidentAttributes_DBID")) = False Then
            DBID.Text = Session("IncidentAttributes_DBID")
        End If
        'AttributesList - Text and Value
        If IsNothing(Session("IncidentAttributes_AttributesList_Text")) = False And IsNothing(Session("IncidentAttributes_AttributesList_Value")) = False Then
            AttributesList.Items.Item(0).Text = Session("IncidentAttributes_AttributesList_Text")
            AttributesList.Items.Item(0).Value = Session("IncidentAttributes_AttributesList_Value")
        End If
        'ValuesList - Text and Value
        If IsNothing(Session("IncidentAttributes_ValuesList_Text")) = False And IsNothing(Session("IncidentAttributes_ValuesList_Value")) = False Then
            ValuesList.Items.Item(0).Text = Session("IncidentAttributes_ValuesList_Text")
            ValuesList.Items.Item(0).Value = Session("IncidentAttributes_ValuesList_Value")
        End If
        'Attribute
        If IsNothing(Session("IncidentAttributes_Attribute")) = False Then
            Attribute.Text = Session("IncidentAttributes_Attribute")
        End If
Err_Handler:
    End Sub

End Class
