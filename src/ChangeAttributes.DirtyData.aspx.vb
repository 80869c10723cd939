Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

Partial Public Class ChangeAttributes
    Inherits System.Web.UI.Page

    Public Sub LoadToolTips

        ' When Tracing is exactly "False", a run-time error jumps to NoJump at the end of the sub,
        ' so any tooltips not yet set stay unset.
        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If

        ' Tooltips are set only for the English session language. Other languages leave the
        ' tooltips as they were.
        If Session("Language") = "English" Then
            Attribute.ToolTip = "Click Here to Create/View Attributes for this Asset"
            Attribute.ToolTip = "Enter in an Attribute"
            AttributeValueTextBox.ToolTip = "Enter in an Attribute Value"
            SaveAttribute.ToolTip = "Click here to save the Attribute"
            ClearAttributes.ToolTip = "Click here to clear the Attribute"
            DeleteAttribute.ToolTip = "Click here to delete the Attribute"

        End If

NoJump:

    End Sub

    ''' <summary>
    ''' The grid is rebuilt from scratch on every call, and DataGrid1_Paged, ModifyAttribute_Click
    ''' and the page's loading code depend on it. The row-range arithmetic below assumes 20 rows per
    ''' grid page.
    ''' </summary>
    Public Sub BindData()

        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If

        Dim AttributeID As ButtonColumn
        Dim Attribute As BoundColumn
        Dim AttributeSearchCriteria As String
        Dim AttributeDataset As DataSet
        Dim BizObject As Object

        ' Saved criteria take priority. Without them, the grid shows the attributes of the change
        ' held in RecordLockChangeID. That ID is joined in without quotes, so it must be numeric.
        If Not IsNothing(Session("AttributeSearchCriteria")) Then
            AttributeSearchCriteria = Session("AttributeSearchCriteria")
        Else
            AttributeSearchCriteria = "EAModule = 'Change' AND EAModuleID = " & Session("RecordLockChangeID")
        End If

        BizObject = CreateObject("BizClass.NET")

        ' In "Available Attributes" mode the saved criteria are ignored, and only rows with an
        ' empty or null AttributeID are fetched.
        If Session("ShowInDatagrid") = "Available Attributes" Then

            AttributeDataset = BizObject.EAGet("Attribute", _
            "AttributeID, Attribute, AttributeValue", "AttributeID = '' or AttributeID is Null", 9999, "AttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        Else
            AttributeDataset = BizObject.EAGet("Attribute", _
            "AttributeID, Attribute, AttributeValue", AttributeSearchCriteria, 9999, "AttributeID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End If

        'Attach Dataset to DataGrid

        Dim RowCount = AttributeDataset.Tables(0).Rows.Count

        ' Columns are cleared first because they are added in code. Without the clear, each bind
        ' would append another set of three columns.
        DataGrid1.Columns.Clear()

        AttributeID = New ButtonColumn
        AttributeID.HeaderText = "Unique ID"
        AttributeID.DataTextField = "AttributeID"
        ' This CommandName must match the string DataGrid1_Click tests for. Otherwise clicking an
        ' ID does nothing.
        AttributeID.CommandName = "AttributeID_Click"
        AttributeID.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(AttributeID)

        Attribute = New BoundColumn
        Attribute.HeaderText = "Request Field"
        Attribute.DataField = "Attribute"
        DataGrid1.Columns.Add(Attribute)

        Dim AttributeValue As New BoundColumn


        With AttributeValue
            .HeaderText = "Request Field Value"
            .DataField = "AttributeValue"

            DataGrid1.Columns.Add(AttributeValue)

            ' With fewer than 20 rows there is only one page, so a page index kept from an
            ' earlier, larger result is reset to 0 to keep it in range.
            If RowCount < 20 Then
                DataGrid1.CurrentPageIndex = 0
            End If

            DataGrid1.DataSource = AttributeDataset.Tables(0)
            DataGrid1.DataBind()
            If DataGrid1.Items.Count = 0 Then
                PageLabel1.Visible = False
                DataGrid1.Visible = False
                NumFoundLabel.Text = ""
            Else
                ' The displayed page number is one-based, so CurrentPageIndex 1 of a 5-page grid
                ' reads "Viewing Page 2 Of 5", with both words translated.
                PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
                PageLabel1.Visible = True
                PageLabel1.ForeColor = System.Drawing.Color.White
                DataGrid1.Visible = True
                Dim CurrentPage As Integer
                Dim LowRowCount As Integer
                Dim HighRowCount As Integer
                CurrentPage = DataGrid1.CurrentPageIndex + 1
                ' Example: on the third page with 7 items, LowRowCount = 3*20-20+1 = 41 and
                ' HighRowCount = 41+7-1 = 47. The label then reads "Displaying 41-47 Of 47".
                LowRowCount = (((CurrentPage * 20) - 20) + 1)
                HighRowCount = ((LowRowCount + DataGrid1.Items.Count) - 1)
                NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & LowRowCount & "-" & HighRowCount & " " & Application.Item(Session("Language") & " Of") & " " & RowCount
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        End With

        AttributeDataset.Dispose()
        BizObject = Nothing

NoJump:

    End Sub

    ''' <summary>
    ''' The form is checked in order: the attribute is filled, the value is filled, and the pair is
    ''' not the one already selected. Each failure puts a client-side VBScript MsgBox into
    ''' ErrorMessage and stops before any update.
    ''' </summary>
    Private Sub ModifyAttribute_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If

        Dim qfields(255) As Object
        Dim AttributeDataset As DataSet
        Dim BizObject As Object
        Dim AttributesListRow As DataRow

        If Trim(Me.Attribute.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please Either Select Or Enter an Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(Me.AttributeValueTextBox.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " A Value must be associated with the Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        ' A record counts as existing only when both the typed value and the attribute name equal
        ' the currently selected list entries. Typed text that differs from the selection passes.
        If Trim(Me.AttributeValueTextBox.Text) = Me.ValuesList.SelectedItem.Text And Trim(Me.Attribute.Text) = Trim(Me.AttributesList.SelectedItem.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " This Record Already Exists.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(Me.Attribute.Text).Length <> 0 Then
            ' Each qfields entry is a ready-made "column = value" assignment. Quotes are doubled
            ' the same way as in the list lookups.
            qfields(0) = "Attribute = '" & Replace(Trim(Me.Attribute.Text), "'", "''") & "'"
        Else
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please Either Select Or Enter an Attribute.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If Trim(Me.AttributeValueTextBox.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please Select an Attribute Value to Modify.") & """, vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        qfields(1) = "AttributeValue = '" & Replace(Trim(AttributeValueTextBox.Text), "'", "''") & "'"

        qfields(2) = "EAModule = 'Change'"
        qfields(3) = "EAModuleID = " & Session("RecordLockChangeID")

        ' The timestamp is built by hand as year-month-day hour:minute:second, with no zero
        ' padding. For example, month 3 appears as "3", not "03".
        If Not Trim(Now()).Length = 0 And IsDate(Now()) Then

            Dim TempDateStr As String
            TempDateStr = ""
            Dim dtNow As Date = Now()
            TempDateStr = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            qfields(4) = "LastModifiedDate = '" & Trim(TempDateStr) & "'"

        Else
            qfields(4) = "LastModifiedDate = NULL"
        End If

        ' LastModifiedBy is added only for a non-blank login, so that slot can stay empty.
        If Not Trim(Session("LoginID")).Length = 0 Then
            qfields(5) = "LastModifiedBy = '" & Trim(Replace(Session("LoginID"), "'", "''")) & "'"
        End If

        Dim Qualifier As String
        Dim AttributeID As Long
        ' DBID holds the key of the row being changed. It is used both in the qualifier text and
        ' as the numeric ID passed to EAUpdate.
        Qualifier = "AttributeID = " & Trim(DBID.Text)
        AttributeID = DBID.Text

        BizObject = CreateObject("BizClass.NET")
        ' EAUpdate returns an AttributeID, which is written back into DBID before the form is
        ' cleared below.
        AttributeID = BizObject.EAUpdate(AttributeID, "Attribute", Qualifier, Session("LoginID"), qfields, Session("LoginType"), Session("LoginID"), Session.SessionID)
        BizObject = Nothing

        DBID.Text = AttributeID

        ' The attribute list is rebuilt from the distinct names saved for this change, with a
        ' blank first entry. Each item uses the name as both text and value, which is what
        ' AttributesList_SelectedIndexChanged looks up.
        AttributesList.Items.Clear()
        AttributesList.Items.Add(" ")

        '* Get Attributes
        BizObject = CreateObject("BizClass.NET")
        AttributeDataset = BizObject.EASelect("Select Distinct Attribute FROM Attribute WHERE EAModule = 'Change' AND EAModuleID = " & Session("RecordLockChangeID") & " ORDER BY Attribute ASC", Session("LoginType"), Session("LoginID"), Session.SessionID)
        For Each AttributesListRow In AttributeDataset.Tables(0).Rows
            AttributesList.Items.Add(New ListItem(AttributesListRow("Attribute").ToString, AttributesListRow("Attribute").ToString))
        Next AttributesListRow
        AttributeDataset.Dispose()
        BizObject = Nothing

        ValuesList.Items.Clear()
        ValuesList.Items.Add("")
        Attribute.Text = ""
        AttributeValueTextBox.Text = ""
        DBID.Text = ""

        ' The search criteria are reset to this change, or to every Change attribute when no
        ' change is locked, so the BindData call that follows shows the updated rows.
        Session.Remove("AttributeSearchCriteria")

        If Not IsNothing(Session("RecordLockChangeID")) Then
            Session.Add("AttributeSearchCriteria", "EAModule = 'Change' AND EAModuleID = " & Session("RecordLockChangeID"))
        Else
            Session.Add("AttributeSearchCriteria", "EAModule = 'Change'")
        End If

        BindData()

NoJump:

    End Sub

    ''' <summary>
    ''' Current form choices are copied into session so they can be reapplied after the page is left
    ''' and reloaded. A blank field is skipped, which leaves any earlier session value for that
    ''' field in place.
    ''' </summary>
    Private Sub SaveDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If

        Dim CurrentDBIDValue As String
        Dim CurrentAttributesList As String
        Dim CurrentValuesList As String
        Dim CurrentAttribute As String

        'Save the current choices for future use
        If Not IsNothing(Session("RecordLockChangeID")) Then
            Session.Remove("ChangeID")
            Session.Add("ChangeID", Session("RecordLockChangeID"))
        End If

        CurrentDBIDValue = Me.DBID.Text
        If Trim(CurrentDBIDValue).Length <> 0 Then
            Session.Remove("ChangeAttributes_DBID")
            Session.Add("ChangeAttributes_DBID", DBID.Text)
        End If

        ' SelectedItem is read directly, so each list must have a selected item here.
        CurrentAttributesList = Me.AttributesList.SelectedItem.Text
        If Trim(CurrentAttributesList).Length <> 0 Then
            Session.Remove("ChangeAttributes_AttributesList_Text")
            Session.Add("ChangeAttributes_AttributesList_Text", AttributesList.SelectedItem.Text)
            Session.Remove("ChangeAttributes_AttributesList_Value")
            Session.Add("ChangeAttributes_AttributesList_Value", AttributesList.SelectedItem.Value)
        End If

        CurrentValuesList = Me.ValuesList.SelectedItem.Text
        If Trim(CurrentValuesList).Length <> 0 Then
            Session.Remove("ChangeAttributes_ValuesList_Text")
            Session.Add("ChangeAttributes_ValuesList_Text", ValuesList.SelectedItem.Text)
            Session.Remove("ChangeAttributes_ValuesList_Value")
            Session.Add("ChangeAttributes_ValuesList_Value", ValuesList.SelectedItem.Value)
        End If

        CurrentAttribute = Me.Attribute.Text
        If Trim(CurrentAttribute).Length <> 0 Then
            Session.Remove("ChangeAttributes_Attribute")
            Session.Add("ChangeAttributes_Attribute", Attribute.Text)
        End If

NoJump:

    End Sub

    ''' <summary>
    ''' This reverses SaveDirtyData using the same keys. The saved text and value overwrite the
    ''' first item of each list rather than selecting a matching entry, so both lists must already
    ''' hold at least one item.
    ''' </summary>
    Private Sub RestoreDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If

        'ReBind the dirty data
        If Not IsNothing(Session("ChangeAttributes_DBID")) Then
            Me.DBID.Text = Session("ChangeAttributes_DBID")
        End If

        ' Both the text and the value key must be present before either is applied.
        If Not IsNothing(Session("ChangeAttributes_AttributesList_Text")) And Not IsNothing(Session("ChangeAttributes_AttributesList_Value")) Then
            Me.AttributesList.Items(0).Text = Session("ChangeAttributes_AttributesList_Text")
            Me.AttributesList.Items(0).Value = Session("ChangeAttributes_AttributesList_Value")
        End If

        If Not IsNothing(Session("ChangeAttributes_ValuesList_Text")) And Not IsNothing(Session("ChangeAttributes_ValuesList_Value")) Then
            Me.ValuesList.Items(0).Text = Session("ChangeAttributes_ValuesList_Text")
            Me.ValuesList.Items(0).Value = Session("ChangeAttributes_ValuesList_Value")
        End If

        If Not IsNothing(Session("ChangeAttributes_Attribute")) Then
            Me.Attribute.Text = Session("ChangeAttributes_Attribute")
        End If

NoJump:

    End Sub

    ''' <summary>
    ''' This removes every key SaveDirtyData writes, plus the lock and highlight keys set by
    ''' DataGrid1_Click. A later RestoreDirtyData then changes nothing.
    ''' </summary>
    Private Sub ClearDirtyData()

        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If


        Session.Remove("ChangeID")
        Session.Remove("ChangeAttributes_AttributeID")
        Session.Remove("ChangeAttributes_DBID")
        Session.Remove("ChangeAttributes_AttributesList_Text")
        Session.Remove("ChangeAttributes_AttributesList_Value")
        Session.Remove("ChangeAttributes_ValuesList_Value")
        Session.Remove("ChangeAttributes_ValuesList_Text")
        Session.Remove("ChangeAttributes_Attribute")
        Session.Remove("ChangeAttributes_AttributeValue")
        Session.Remove("RecordLockChangeAttributeID")
        Session.Remove("HighlightedChangeAttributeID")

NoJump:

    End Sub

    ''' <summary>
    ''' Deleting is a two-step confirmation. This click only checks that a row is loaded, switches
    ''' the button to a translated "Are you Sure?" and enables Yes and No. Clear_Info later disables
    ''' them again.
    ''' </summary>
    Private Sub DeleteAttribute_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteAttribute.Click

        If Session("Tracing") = "False" Then
            On Error GoTo NoJump
        End If

        ' DBID is filled only after a row has been chosen, so a blank value means there is nothing
        ' to delete.
        If IsNothing(DBID.Text) Or Trim(Me.DBID.Text).Length = 0 Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""Please select a Request Field to Delete."", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        DeleteAttribute.Text = Application.Item(Session("Language") & " Are you Sure?")
        DeleteAttribute.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

NoJump:

    End Sub

End Class
