' Adds purchase order line items when the add button is clicked, either from the manual entry
' fields, from rows ticked in the item grid, or both. A first pass over the grid checks the
' quantity of each ticked row, and then the manual fields are checked. Each line is then turned
' into an array of "Column = value" strings and handed to the EasyAccess.biz object, which saves a
' new record or updates the one whose key is in DBID. Session state carries the purchase order
' key, the login details and the view flags. The handler ends by resetting those flags, clearing
' the inputs and redirecting to the page.
Imports System.Web
Imports System.Web.Mail
Imports System.data.OleDb
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls

Partial Public Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Steps run in a fixed order: check the grid quantities, check the manual fields, save the
    ''' manual line, save each ticked grid row, reset the session view state, then redirect. Because
    ''' any check can exit early, no row is written until every ticked grid quantity and every
    ''' manual field has passed.
    ''' </summary>
    Private Sub AddLineItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLineItem.Click

        ' Errors are trapped only when Tracing is "False". A trapped error jumps to myerror and
        ' ends the handler with a message, and rows already saved stay saved. With tracing on,
        ' errors surface normally.
        If Session("Tracing") = "False" Then On Error GoTo myerror

        Dim HighlightedIDCheckBox As CheckBox
        Dim DBUpdate As Object
        Dim HighlightedID As Object
        Dim ItemDataGridItem As DataGridItem
        Dim QuantityTextBox As TextBox
        ' PerformAdd becomes True once any grid row is ticked. It decides whether the manual
        ' fields are mandatory and whether the second grid pass runs.
        Dim PerformAdd As Boolean

        'Save any quantity changes for highlighted items before the new item row is added
        If Session("ShowItemCatalogue") = True Or Session("ShowMyFavorites") = True Then
            ' This pass only validates. The ticked rows are saved later, so one bad quantity stops
            ' the whole add before anything is written.
            For Each ItemDataGridItem In DataGrid1.Items

                'Initialize variables
                HighlightedIDCheckBox = DirectCast(ItemDataGridItem.FindControl("CheckBox1"), CheckBox)
                QuantityTextBox = DirectCast(ItemDataGridItem.FindControl("TextBox1"), TextBox)

                If HighlightedIDCheckBox.Checked = True Then

                    'Track if there are any highlighted items
                    PerformAdd = True

                    ' A quantity that is not numeric turns its box tomato and stops the handler.
                    ' Boxes of rows already checked in this pass were reset to WhiteSmoke.
                    If Not IsNumeric(QuantityTextBox.Text) Then
                        QuantityTextBox.BackColor = Drawing.Color.Tomato
                        ' The text comes from Application state under a key made of the session
                        ' language followed by the English sentence. It is wrapped in a VBScript
                        ' MsgBox block inside the ErrorMessage label, so the browser shows it as a
                        ' dialog after the postback.
                        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " The Quantity is not a whole number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                        Exit Sub
                    Else
                        QuantityTextBox.BackColor = Drawing.Color.WhiteSmoke
                    End If

                End If
            Next
        End If

        Dim ExecuteSQLUpdate As String, UpdateSheet As Object
        Dim MessageSheet As Object
        Dim NewMessageDate As String
        ' The array has 256 slots, but only indexes 0 to 16 are filled. Each holds one column
        ' assignment, and the grid pass reuses the same array for every row.
        Dim SQLArray(255)

        ' With no grid row ticked, the manual form is the only source of a line, so every required
        ' field must be filled.
        If PerformAdd = False Then
            If Trim(ItemNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(PartNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(Status.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(QuantityRequested.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Quantity.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Not IsNumeric(QuantityRequested.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Quantity as a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(ItemCost.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Item Cost.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(Description.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

        End If

        ' When grid rows are ticked, a manual line is still saved if any one of these four fields
        ' has text, and then the same checks apply to it. If all four are blank, only the grid
        ' rows are saved.
        If Not Trim(ItemNumber.Text) = "" Or Not Trim(PartNumber.Text) = "" Or Not Trim(Status.SelectedItem.Text) = "" Or Not Trim(QuantityRequested.Text) = "" Then

            'Check for the minimum required fields
            If Trim(ItemNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(PartNumber.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(Status.SelectedItem.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(QuantityRequested.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Quantity.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Not IsNumeric(QuantityRequested.Text) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Quantity as a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(ItemCost.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Item Cost.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Trim(Description.Text) = "" Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If

            If Not QuantityRequested.Text = "" And IsNumeric(QuantityRequested.Text) Then
                If Not ItemCost.Text = "" And IsNumeric(ItemCost.Text) Then
                    ' The line total is quantity times cost, for example 3 * 2.50 = 7.5. If the
                    ' cost is not numeric, the add stops and asks for the cost.
                    LineItemAmount.Text = QuantityRequested.Text * ItemCost.Text
                Else
                    ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Item Cost.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                    Exit Sub
                End If
            End If


            ' Doubling each single quote keeps the value inside its quoted literal. The purchase
            ' order key comes from the session record lock rather than from a control.
            SQLArray(0) = "PurchaseOrderID = '" & Replace(Session("RecordLockPurchaseOrderID"), "'", "''") & "'"

            If Not Trim(ItemNumber.Text) = "" Then
                SQLArray(1) = "ItemNumber = '" & Replace(ItemNumber.Text, "'", "''") & "'"
            Else
                SQLArray(1) = "ItemNumber  = NULL"
            End If

            If Not Trim(PartNumber.Text) = "" Then
                SQLArray(2) = "PartNumber = '" & Replace(PartNumber.Text, "'", "''") & "'"
            Else
                SQLArray(2) = "PartNumber  = NULL"
            End If

            If Not Trim(Description.Text) = "" Then
                SQLArray(3) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
            Else
                SQLArray(3) = "Description  = NULL"
            End If

            If Not IsNothing(Status.SelectedItem) Then
                SQLArray(4) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            Else
                SQLArray(4) = "Status = ''"
            End If

            If Not Trim(QuantityRequested.text) = "" Then
                SQLArray(5) = "QuantityRequested = '" & Replace(QuantityRequested.Text, "'", "''") & "'"
            Else
                SQLArray(5) = "QuantityRequested  = NULL"
            End If

            If Not Trim(ItemCost.text) = "" Then
                ' Commas become periods so a decimal typed as "2,50" is stored as "2.50". The same
                ' swap is applied to the amount and to both received values.
                SQLArray(6) = "ItemCost = '" & Replace(Replace(ItemCost.Text, ",", "."), "'", "''") & "'"
            Else
                SQLArray(6) = "ItemCost = NULL"
            End If

            If Not Trim(LineItemAmount.Text) = "" Then
                SQLArray(7) = "Amount = '" & Replace(Replace(LineItemAmount.Text, ",", "."), "'", "''") & "'"
            Else
                SQLArray(7) = "Amount = NULL"
            End If

            ' The receiving fields are optional, and a blank one is sent as NULL.
            If Not Trim(DateReceived.text) = "" Then
                SQLArray(8) = "DateReceived = '" & Replace(DateReceived.Text, "'", "''") & "'"
            Else
                SQLArray(8) = "DateReceived = NULL"
            End If

            If Not Trim(ReceivedBy.text) = "" Then
                SQLArray(9) = "ReceivedBy = '" & Replace(ReceivedBy.Text, "'", "''") & "'"
            Else
                SQLArray(9) = "ReceivedBy = NULL"
            End If

            If Not Trim(QuantityReceived.text) = "" Then
                SQLArray(10) = "QuantityReceived = '" & Replace(Replace(QuantityReceived.Text, ",", "."), "'", "''") & "'"
            Else
                SQLArray(10) = "QuantityReceived = NULL"
            End If

            If Not Trim(ReceivedCost.text) = "" Then
                SQLArray(11) = "ReceivedCost = '" & Replace(Replace(ReceivedCost.Text, ",", "."), "'", "''") & "'"
            Else
                SQLArray(11) = "ReceivedCost = NULL"
            End If

            'Insert the values in blank fields
            If DBID.Text = "" Then

                ' An empty DBID means this line has no record yet. Slots 12 to 16 add the module
                ' name, the submitter and the create and modify stamps that only a new record
                ' needs.
                SQLArray(12) = "EAModule = 'PurchaseOrder'"
                SQLArray(13) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

                'Get current date and time
                Dim dtNow As Date = Now
                ' The parts are not zero-padded, so a time of five past nine with zero seconds
                ' becomes "9:5:0".
                NewMessageDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                SQLArray(14) = "CreateDate = '" & NewMessageDate & "'"
                SQLArray(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                SQLArray(16) = "LastModifiedDate = '" & NewMessageDate & "'"

                'Save the new record to the database
                MessageSheet = CreateObject("EasyAccess.biz")
                ' EASave takes the table name, the key column name, the assignments and the login
                ' and session identity. Its return value is kept as the new line's key.
                DBUpdate = MessageSheet.EASave("LineItem", "LineItemID", SQLArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                MessageSheet = Nothing

                ' Storing the key in DBID and in RecordLockLineItemID makes a later click on the
                ' same line take the update branch instead of inserting again. Remove then Add
                ' replaces any earlier value.
                DBID.Text = DBUpdate
                Session.Remove("RecordLockLineItemID")
                Session.Add("RecordLockLineItemID", DBID.Text)
            Else
                'Otherwise, the record is already in the database

                SQLArray(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                ' On update, slots 12 to 14 are left unset, so the submitter and create date are
                ' not resent. Only the modify stamps are refreshed.
                Dim dtNow As Date = Now
                NewMessageDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                SQLArray(16) = "LastModifiedDate = '" & NewMessageDate & "'"

                'Save the changed record.
                ExecuteSQLUpdate = "LineItemID = " & CLng(DBID.Text)
                HighlightedID = CLng(DBID.Text)

                UpdateSheet = CreateObject("EasyAccess.biz")
                ' EAUpdate receives the key, the table, the condition string that picks the row,
                ' the assignments and the login and session identity.
                DBUpdate = UpdateSheet.EAUpdate(HighlightedID, "LineItem", ExecuteSQLUpdate, Session("LoginID"), SQLArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                UpdateSheet = Nothing
            End If

        End If

        Dim ID As Integer
        ID = 1

        'Save the new quantity for highlighted items
        If PerformAdd = True Then

            ' This second pass saves each ticked row as a new line. Its values are read from fixed
            ' cell positions: item 3, part 4, status 5, description 6 and cost 7, with the
            ' quantity taken from the row's text box.
            For Each ItemDataGridItem In DataGrid1.Items

                'Initialize variables
                HighlightedIDCheckBox = DirectCast(ItemDataGridItem.FindControl("CheckBox1"), CheckBox)
                QuantityTextBox = DirectCast(ItemDataGridItem.FindControl("TextBox1"), TextBox)

                If HighlightedIDCheckBox.Checked = True Then

                    SQLArray(0) = "PurchaseOrderID = '" & Replace(Session("RecordLockPurchaseOrderID"), "'", "''") & "'"
                    SQLArray(1) = "ItemNumber = '" & Replace(ItemDataGridItem.Cells(3).Text, "'", "''") & "'"
                    SQLArray(2) = "PartNumber = '" & Replace(ItemDataGridItem.Cells(4).Text, "'", "''") & "'"
                    SQLArray(3) = "Description = '" & Replace(ItemDataGridItem.Cells(6).Text, "'", "''") & "'"
                    SQLArray(4) = "Status = '" & Replace(ItemDataGridItem.Cells(5).Text, "'", "''") & "'"
                    SQLArray(5) = "QuantityRequested = '" & Replace(QuantityTextBox.Text, "'", "''") & "'"
                    SQLArray(6) = "ItemCost = '" & Replace(Replace(ItemDataGridItem.Cells(7).Text, ",", "."), "'", "''") & "'"
                    ' The amount is the cost cell times the quantity box, converted implicitly.
                    ' For example, a cost of 4 and a quantity of 3 gives 12.
                    SQLArray(7) = "Amount = '" & Replace(ItemDataGridItem.Cells(7).Text * QuantityTextBox.Text, ",", ".") & "'"
                    ' Lines taken from the grid start with no receiving data.
                    SQLArray(8) = "DateReceived = NULL"
                    SQLArray(9) = "ReceivedBy = NULL"
                    SQLArray(10) = "QuantityReceived = NULL"
                    SQLArray(11) = "ReceivedCost = NULL"
                    SQLArray(12) = "EAModule = 'PurchaseOrder'"
                    SQLArray(13) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

                    'Get current date and time
                    Dim dtNow As Date = Now
                    NewMessageDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    SQLArray(14) = "CreateDate = '" & NewMessageDate & "'"
                    SQLArray(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    SQLArray(16) = "LastModifiedDate = '" & NewMessageDate & "'"

                    'Save the new record to the database
                    MessageSheet = CreateObject("EasyAccess.biz")
                    ' Each ticked row gets its own EASave call and so its own new record. The
                    ' returned key is not kept.
                    DBUpdate = MessageSheet.EASave("LineItem", "LineItemID", SQLArray, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    MessageSheet = Nothing

                End If

                ID = ID + 1
            Next
        End If

        ' These reset the view so the catalogue is shown and favorites are hidden. They also drop
        ' the selected line, the highlighted line and the grid page, so the list reloads from its
        ' first page.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        ClearFields()
        ' The redirect reloads the page with a fresh request, so a browser refresh does not post
        ' the add again.
        Response.Redirect("PurchaseOrderLineItems.aspx")

' The label sits at the very end, so a trapped error shows a message and leaves the handler.
myerror:
        ' Response.Redirect ends the request by raising ThreadAbortException, which with trapping
        ' on also lands here. The type check keeps a successful redirect from showing an error.
        ' Quotes and line breaks in the description are replaced so the MsgBox string stays on one
        ' line.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The line items could not be added: " & Replace(Replace(Replace(Err.Description, """", "'"), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
