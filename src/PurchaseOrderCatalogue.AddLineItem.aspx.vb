' Validates a purchase-order line-item form and builds an array of "Column = value" assignment
' strings from its fields. It passes that array to a late-bound business object, which either
' inserts a new line item or updates an existing one. The hidden DBID field chooses the path:
' empty means insert, and a numeric value means an update of that LineItemID. On success the
' handler resets the session keys that drive the catalogue grid, calls ClearFields and redirects
' back to PurchaseOrderCatalogue.aspx. Each validation failure writes a client-side VBScript
' MsgBox into ErrorMessage and exits before anything is saved.
Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

    Private Sub AddLineItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLineItem.Click
        ' The handler is installed only when the session's Tracing value is the string "False".
        ' Otherwise runtime errors propagate to the page. When it is installed, an error ends the
        ' handler at SaveError with a message and no redirect.
        If Session("Tracing") = "False" Then On Error GoTo SaveError

        Dim Biz As Object
        Dim UpdateString As String
        Dim CurrentDate As String
        Dim Item As Object
        Dim ReturnedID As Object
        Dim Parameter() As Object
        Dim RecordID As Long

        'validate fields
        If Trim(ItemNumber.Text) = "" Then
            ' The Application lookup key is Session("Language") joined to the English prompt, so a
            ' language value X reads the entry "X Please enter the Item Number." and embeds
            ' whatever text is stored there in the MsgBox call.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application _
            (Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(PartNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application _
            (Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application _
            (Session("Language") & " Please enter the Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(QuantityRequested.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application _
            (Session("Language") & " Please enter the Quantity.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Not IsNumeric(QuantityRequested.Text) Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application _
            (Session("Language") & " Please enter the Quantity as a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf (QuantityRequested.Text <> "" And IsNumeric(QuantityRequested.Text)) AndAlso (ItemCost.Text <> "" And IsNumeric(ItemCost.Text)) Then
            LineItemAmount.Text = QuantityRequested.Text * ItemCost.Text
        End If

        ' ReDim gives 256 slots, 0 through 255, and all of them are passed to the business object
        ' whether or not they are filled.
        ReDim Parameter(255)
        'Build comma delimited string to update Line Item.
        Parameter(0) = "PurchaseOrderID = '" & Replace(Session("RecordLockPurchaseOrderCatalogueID"), "'", "''") & "'"
        If Trim(ItemNumber.Text) <> "" Then
            Parameter(1) = "ItemNumber = '" & Replace(ItemNumber.Text, "'", "''") & "'"
        Else
            Parameter(1) = "ItemNumber  = NULL"
        End If
        If Trim(PartNumber.Text) <> "" Then
            Parameter(2) = "PartNumber = '" & Replace(PartNumber.Text, "'", "''") & "'"
        Else
            Parameter(2) = "PartNumber  = NULL"
        End If
        If Trim(Description.Text) <> "" Then
            Parameter(3) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            Parameter(3) = "Description  = NULL"
        End If
        If Not IsNothing(Status.SelectedItem) Then
            Parameter(4) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        Else
            Parameter(4) = "Status = ''"
        End If

        If Trim(QuantityRequested.Text) <> "" Then
            ' Commas are turned into dots before quoting, so "2,5" is sent as '2.5'. ItemCost,
            ' Amount and ReceivedCost get no such conversion.
            Parameter(5) = "QuantityRequested = '" & Replace(Replace(QuantityRequested.Text, ",", "."), "'", "''") & "'"
        Else : Parameter(5) = "QuantityRequested  = NULL"
        End If
        If Trim(ItemCost.Text) <> "" Then
            Parameter(6) = "ItemCost = '" & Replace(ItemCost.Text, "'", "''") & "'"
        Else : Parameter(6) = "ItemCost = NULL"
        End If
        If Trim(LineItemAmount.Text) <> "" Then
            Parameter(7) = "Amount = '" & Replace(LineItemAmount.Text, "'", "''") & "'"
        Else
            Parameter(7) = "Amount = NULL"
        End If
        If Trim(DateReceived.Text) <> "" Then
            Parameter(8) = "DateReceived = '" & Replace(DateReceived.Text, "'", "''") & "'"
        Else : Parameter(8) = "DateReceived = NULL"
        End If
        If Trim(ReceivedBy.Text) <> "" Then
            Parameter(9) = "ReceivedBy = '" & Replace(ReceivedBy.Text, "'", "''") & "'"
        Else : Parameter(9) = "ReceivedBy = NULL"
        End If
        If Trim(QuantityReceived.Text) <> "" Then
            Parameter(10) = "QuantityReceived = '" & Replace(Replace(QuantityReceived.Text, ",", "."), "'", "''") & "'"
        Else : Parameter(10) = "QuantityReceived = NULL"
        End If
        If Trim(ReceivedCost.Text) <> "" Then
            Parameter(11) = "ReceivedCost = '" & Replace(ReceivedCost.Text, "'", "''") & "'"
        Else : Parameter(11) = "ReceivedCost = NULL"
        End If

        'If there is a record id then save, otherwise add new record
        If DBID.Text = "" Then
            ' The insert path also fills the audit slots 12 through 16: module, submitter,
            ' creation time and last-modified data.
            Parameter(12) = "EAModule = 'PurchaseOrder'"
            Parameter(13) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Dim dtNow As Date = Now
            ' The parts are not zero-padded, so March 5 at 9:04:07 gives the year followed by
            ' "-3-5 9:4:7". The same string is used for both CreateDate and LastModifiedDate.
            CurrentDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
            Parameter(14) = "CreateDate = '" & CurrentDate & "'"

            Parameter(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Parameter(16) = "LastModifiedDate = '" & CurrentDate & "'"


            ' The object is created late-bound by ProgID. EASave receives the table, key column,
            ' parameter array and session identity, and its return value becomes the new record id
            ' shown in DBID.
            Biz = CreateObject("EasyAccess.biz")

            ReturnedID = Biz.EASave("LineItem", "LineItemID", Parameter, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Biz = Nothing
            DBID.Text = CStr(ReturnedID)

            ' The new id is also stored under RecordLockLineItemID, so the session refers to the
            ' record just created.
            Session.Remove("RecordLockLineItemID")
            Session.Add("RecordLockLineItemID", DBID.Text)

        Else
            ' The update path sets only slots 15 and 16, leaving slots 12 through 14 as Nothing,
            ' so submitter and creation date are not sent again.
            Parameter(15) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"

            Dim dtNow As Date = Now
            CurrentDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

            Parameter(16) = "LastModifiedDate = '" & CurrentDate & "'"

            ' A DBID that does not parse as a Long ends the handler without saving, clearing or
            ' redirecting.
            If Not Long.TryParse(DBID.Text, RecordID) Then
                Exit Sub
            End If
            ' The id is parsed into a Long and used to build the key filter, for example
            ' "LineItemID = 42", while the raw DBID text is also passed as Item.
            UpdateString = "LineItemID = " & CStr(RecordID)

            Item = DBID.Text
            Biz = CreateObject("EasyAccess.biz")
            ReturnedID = Biz.EAUpdate(Item, "LineItem", UpdateString, Session("LoginID"), Parameter, Session("LoginType"), Session("LoginID"), Session.SessionID)
            Biz = Nothing

        End If

        ' These keys are reset so the reloaded page shows the item catalogue with no stored
        ' selection, highlight or grid page.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)
        Session.Remove("SelectedCatalogueLineItem")
        Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Session.Remove("PurchaseOrderCatalogueItemDatagridPage")

        ClearFields()

        Response.Redirect("PurchaseOrderCatalogue.aspx")

SaveError:
        ' Response.Redirect ends the request by raising a ThreadAbortException, so that exception
        ' type is excluded and a successful save does not show the failure message.
        If Not TypeOf Err.GetException() Is System.Threading.ThreadAbortException Then ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" The line item could not be saved. "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

End Class
