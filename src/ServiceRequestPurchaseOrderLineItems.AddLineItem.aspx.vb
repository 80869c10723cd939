Option Strict Off
Option Explicit On

Partial Public Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves line items for the session's purchase order from two sources: rows ticked in the
    ''' catalogue grid, each inserted as a new line item with its typed quantity, and the manual
    ''' entry fields, inserted or updated according to DBID. Validation runs first for whichever
    ''' source applies, and a failure stops the click before anything is saved.
    ''' </summary>
    Private Sub AddLineItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLineItem.Click
        Dim ItemChecked As Boolean

        If Session("Tracing") = "False" Then
            On Error GoTo AddLineItemError
        End If

        ' The grid is checked only while the catalogue or favourites view is on; otherwise
        ' ItemChecked stays False and only the manual fields count.
        If Session("ShowItemCatalogue") = True Or Session("ShowMyFavorites") = True Then

            Dim ci As DataGridItem
            Dim box1 As CheckBox
            Dim tb1 As TextBox
            For Each ci In DataGrid1.Items
                ' Each grid row is expected to carry CheckBox1 for selection and TextBox1 for the
                ' quantity.
                box1 = CType(ci.FindControl("CheckBox1"), CheckBox)
                tb1 = CType(ci.FindControl("TextBox1"), TextBox)
                If box1.Checked Then
                    ItemChecked = True
                    ' The first ticked row with a non-numeric quantity is tinted and stops the
                    ' whole click, so no ticked row is saved; ticked rows before it get the normal
                    ' colour back.
                    If IsNumeric(tb1.Text) = False Then
                        tb1.BackColor = System.Drawing.Color.Tomato
                        ' Messages come from the object stored under Application "Item", indexed
                        ' by the language name plus the English text.
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " The Quantity is not a whole number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                        Exit Sub
                    Else
                        tb1.BackColor = System.Drawing.Color.WhiteSmoke
                    End If
                End If
            Next
        End If

        ' The manual fields are mandatory only when nothing is ticked in the grid.
        If ItemChecked <> True Then

            If Trim(ItemNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(PartNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(Status.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If


            If Trim(QuantityRequested.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Quantity.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            ElseIf IsNumeric(QuantityRequested.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Quantity as a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(ItemCost.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Item Cost.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(Description.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        Dim ValueArray(255) As Object
        Dim RetVal As Object
        Dim EASaveObject As Object
        Dim EAUpdateObject As Object

        ' This block also runs when grid rows are ticked if any of these four fields has text, so
        ' partly filled manual fields are checked in full and saved alongside the ticked rows;
        ' with nothing ticked the first block has already passed them.
        If Trim(ItemNumber.Text) <> "" Or Trim(PartNumber.Text) <> "" Or Trim(Status.SelectedItem.Text) <> "" Or Trim(QuantityRequested.Text) <> "" Then

            If Trim(ItemNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(PartNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(Status.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(QuantityRequested.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Quantity.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            ElseIf IsNumeric(QuantityRequested.Text) = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Quantity as a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(ItemCost.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Item Cost.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            If Trim(Description.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item")(Session("Language") & " Please enter the Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If

            ' Amount is quantity times cost, both parsed with the current culture; for example 3
            ' and 2.5 give 7.5, shown in LineItemAmount and saved below.
            If QuantityRequested.Text <> "" And IsNumeric(QuantityRequested.Text) = True AndAlso (ItemCost.Text <> "" And IsNumeric(ItemCost.Text) = True) Then
                LineItemAmount.Text = CDbl(QuantityRequested.Text) * CDbl(ItemCost.Text)
            End If

            ValueArray(0) = "PurchaseOrderID = '" & Replace(Session("RecordLockPurchaseOrderID"), "'", "''") & "'"

            If Trim(ItemNumber.Text) <> "" Then
                ValueArray(1) = "ItemNumber = '" & Replace(ItemNumber.Text, "'", "''") & "'"
            Else
                ValueArray(1) = "ItemNumber  = NULL"
            End If

            If Trim(PartNumber.Text) <> "" Then
                ValueArray(2) = "PartNumber = '" & Replace(PartNumber.Text, "'", "''") & "'"
            Else
                ValueArray(2) = "PartNumber  = NULL"
            End If

            If Trim(Description.Text) <> "" Then
                ValueArray(3) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
            Else
                ValueArray(3) = "Description  = NULL"
            End If

            If Not IsNothing(Status.SelectedItem) Then
                ValueArray(4) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            Else
                ValueArray(4) = "Status = ''"
            End If

            If Trim(QuantityRequested.Text) <> "" Then
                ValueArray(5) = "QuantityRequested = '" & Replace(QuantityRequested.Text, "'", "''") & "'"
            Else
                ValueArray(5) = "QuantityRequested  = NULL"
            End If

            If Trim(ItemCost.Text) <> "" Then
                ' Commas become dots, so a cost typed as "2,5" is stored as "2.5"; amount,
                ' received quantity and received cost get the same treatment.
                ValueArray(6) = "ItemCost = '" & Replace(Replace(ItemCost.Text, ",", "."), "'", "''") & "'"
            Else
                ValueArray(6) = "ItemCost = NULL"
            End If

            If Trim(LineItemAmount.Text) <> "" Then
                ValueArray(7) = "Amount = '" & Replace(Replace(LineItemAmount.Text, ",", "."), "'", "''") & "'"
            Else
                ValueArray(7) = "Amount = NULL"
            End If

            If Trim(DateReceived.Text) <> "" Then
                ValueArray(8) = "DateReceived = '" & Replace(DateReceived.Text, "'", "''") & "'"
            Else
                ValueArray(8) = "DateReceived = NULL"
            End If

            If Trim(ReceivedBy.Text) <> "" Then
                ValueArray(9) = "ReceivedBy = '" & Replace(ReceivedBy.Text, "'", "''") & "'"
            Else
                ValueArray(9) = "ReceivedBy = NULL"
            End If

            If Trim(QuantityReceived.Text) <> "" Then
                ValueArray(10) = "QuantityReceived = '" & Replace(Replace(QuantityReceived.Text, ",", "."), "'", "''") & "'"
            Else
                ValueArray(10) = "QuantityReceived = NULL"
            End If

            If Trim(ReceivedCost.Text) <> "" Then
                ValueArray(11) = "ReceivedCost = '" & Replace(Replace(ReceivedCost.Text, ",", "."), "'", "''") & "'"
            Else
                ValueArray(11) = "ReceivedCost = NULL"
            End If

            ' An empty DBID means a new line item: module, submitter and creation stamp are added
            ' and the insert's returned ID is kept.
            If DBID.Text = "" Then
                ValueArray(12) = "EAModule = 'PurchaseOrder'"

                ValueArray(13) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                Dim dtNow As Date = Now()
                ' The timestamp is year-month-day hour:minute:second without zero padding, and
                ' CreateDate and LastModifiedDate share it.
                Dim CurrentDateTime As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                ValueArray(14) = "CreateDate = '" & CurrentDateTime & "'"

                ValueArray(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                ValueArray(16) = "LastModifiedDate = '" & CurrentDateTime & "'"

                EASaveObject = CreateObject("EasyAccess.biz")
                RetVal = EASaveObject.EASave("LineItem", "LineItemID", ValueArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EASaveObject = Nothing

                ' DBID and RecordLockLineItemID hold the new ID so this line item counts as the
                ' current one.
                DBID.Text = RetVal
                'Write values to session
                Session.Remove("RecordLockLineItemID")
                Session.Add("RecordLockLineItemID", DBID.Text)
            Else
                'Using EAUpdate
                ValueArray(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

                Dim dtNow As Date = Now()
                Dim CurrentDateTime As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                ValueArray(16) = "LastModifiedDate = '" & CurrentDateTime & "'"

                ' The filter quotes the ID, while the raw ID text goes in as EAUpdate's first
                ' argument and the login ID as its fourth.
                Dim StringID As String = "LineItemID = '" & Replace(CStr(DBID.Text), "'", "''") & "'"
                Dim StringIDValue As Object = CStr(DBID.Text)
                EAUpdateObject = CreateObject("EasyAccess.biz")
                RetVal = EAUpdateObject.EAUpdate(StringIDValue, "LineItem", StringID, Session("LoginID"), ValueArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                EAUpdateObject = Nothing

            End If
        End If

        Dim i As Integer = 1

        ' ValueArray is reused, but slots 0 to 16 are reassigned for every ticked row, so no value
        ' from the manual save or an earlier row carries over.
        If ItemChecked = True Then        'Thisprocedure is used to add Item to the Cart with ShowItemCatalogue=true, start a new for each loop

            Dim ci As DataGridItem
            Dim box1 As CheckBox
            Dim tb1 As TextBox
            For Each ci In DataGrid1.Items
                box1 = CType(ci.FindControl("CheckBox1"), CheckBox)
                tb1 = CType(ci.FindControl("TextBox1"), TextBox)
                If box1.Checked Then
                    ValueArray(0) = "PurchaseOrderID = '" & Replace(Session("RecordLockPurchaseOrderID"), "'", "''") & "'"
                    ' Grid columns are read by position: 3 item number, 4 part number, 6
                    ' description, 5 status and 7 cost; a change in the grid's column order must
                    ' be matched here.
                    ValueArray(1) = "ItemNumber = '" & Replace(ci.Cells(3).Text, "'", "''") & "'"
                    ValueArray(2) = "PartNumber = '" & Replace(ci.Cells(4).Text, "'", "''") & "'"
                    ValueArray(3) = "Description = '" & Replace(ci.Cells(6).Text, "'", "''") & "'"
                    ValueArray(4) = "Status = '" & Replace(ci.Cells(5).Text, "'", "''") & "'"
                    ValueArray(5) = "QuantityRequested = '" & Replace(tb1.Text, "'", "''") & "'"
                    ValueArray(6) = "ItemCost = '" & Replace(ci.Cells(7).Text, ",", ".") & "'"
                    ' The cost cell text and the quantity text are multiplied as numbers through
                    ' late binding, for example "4.5" times "2" gives 9, and a comma in the result
                    ' becomes a dot.
                    ValueArray(7) = "Amount = '" & Replace(ci.Cells(7).Text * tb1.Text, ",", ".") & "'"
                    ValueArray(8) = "DateReceived = NULL"
                    ValueArray(9) = "ReceivedBy = NULL"
                    ValueArray(10) = "QuantityReceived = NULL"
                    ValueArray(11) = "ReceivedCost = NULL"

                    ValueArray(12) = "EAModule = 'PurchaseOrder'"

                    ValueArray(13) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    Dim dtNow As Date = Now()
                    Dim CurrentDateTime As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    ValueArray(14) = "CreateDate = '" & CurrentDateTime & "'"

                    ValueArray(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    ValueArray(16) = "LastModifiedDate = '" & CurrentDateTime & "'"

                    ' Each ticked row is inserted as a new line item; DBID is not consulted here.
                    EASaveObject = CreateObject("EasyAccess.biz")
                    RetVal = EASaveObject.EASave("LineItem", "LineItemID", ValueArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    EASaveObject = Nothing
                End If
                i += 1
            Next
        End If

        ' After a save the next load shows the catalogue with favourites off.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        'Ensure Selected and Hightlighted Line Item are no longer stored in the Session Object, we add a brand new Line Item and the user should start with a clean page
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")

        ' The grid page index is dropped, so the redirect opens the first page.
        Session.Remove("PurchaseOrderLineitemDatagridPage")		'Remove current page from session, redirect to first page

        ' ClearFields empties the form before the redirect reloads the page.
        ClearFields()
        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
        Exit Sub


' Response.Redirect ends the request with a ThreadAbortException; filtering it out keeps a normal
' redirect from being shown as an error.
AddLineItemError:
        ' Double quotes become single quotes and line breaks become spaces so the message stays
        ' one VBScript string literal.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
    End Sub

End Class
