' Runs the line-item entry form of the purchase-order catalogue page. Two text-change handlers
' keep the line amount equal to quantity times cost. The add handler validates the form and builds
' "Column = value" fragments, then inserts a new LineItem row or updates an existing one through a
' late-bound COM object, resets the form and selection session keys, reloads the product dropdown
' and calls BindData. The catalogue button sets a session flag and redirects back to the page.
' Every handler traps errors only when Session("Tracing") is not "False"; otherwise errors
' propagate.
Imports System.Resources
Imports fi.foundation.fco.r9
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Microsoft.Reporting.WebForms
Partial Public Class PurchaseOrderCatalogue
Inherits System.Web.UI.Page

    Protected Sub ItemCost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemCost.TextChanged
        ' When tracing is "False" no handler is installed and errors propagate; otherwise any
        ' error jumps to the empty label below, so the handler just ends silently.
        If Session("Tracing") = "False" Then
            'do not trap errors
        Else
            On Error GoTo ErrorHandler
        End If
        ' Both fields must be non-empty and numeric before multiplying. Late binding converts both
        ' strings to numbers and the product back to text, so "3" and "2.5" give "7.5".
        If (QuantityRequested.Text <> "") And (IsNumeric(QuantityRequested.Text)) Then
            If (ItemCost.Text <> "") And (IsNumeric(ItemCost.Text)) Then
                LineItemAmount.Text = QuantityRequested.Text * ItemCost.Text
            End If
        End If

ErrorHandler:
    End Sub

    Protected Sub QuantityRequested_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuantityRequested.TextChanged
        If Session("Tracing") = "False" Then
            'do not trap errors
        Else
            On Error GoTo ErrorHandler
        End If
        ' Same calculation as the cost handler, so editing either field refreshes the amount.
        If (QuantityRequested.Text <> "") And (IsNumeric(QuantityRequested.Text)) Then
            If (ItemCost.Text <> "") And (IsNumeric(ItemCost.Text)) Then
                LineItemAmount.Text = QuantityRequested.Text * ItemCost.Text
            End If
        End If

ErrorHandler:
    End Sub

    Protected Sub AddToCatalogue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToCatalogue.Click
        If Session("Tracing") = "False" Then
            'do not trap errors
        Else
            On Error GoTo ErrorHandler
        End If
        Dim lineItemWhereClause As String
        Dim strDate As String
        Dim retVal As Object

        ' Checks run in a fixed order and only the first failing field is reported. Each message
        ' is a client-side VBScript MsgBox written into the ErrorMessage label. Its text comes
        ' from the application-level "Item" lookup, keyed by the session language plus the English
        ' text.
        If Trim(Description.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item") (Session("Language") & " Please enter the Item Description.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(ItemNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item") (Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(PartNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item") (Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(ItemCost.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item") (Session("Language") & " Please enter the Item Cost.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf IsNumeric(ItemCost.Text) = False Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item") (Session("Language") & " Please enter the Item Cost as a Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Trim(Status.SelectedItem.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item("Item") (Session("Language") & " Please enter the Item Status.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else

            ' Holds 256 slots but only indexes 0 to 22 are filled, each with one column
            ' assignment. The unfilled slots stay Nothing.
            Dim cValue(255) As Object

            cValue(0) = "PurchaseOrderID = NULL"

            If Trim(ItemNumber.Text) <> "" Then
                ' Embedded single quotes are doubled so the value stays inside its SQL string
                ' literal, e.g. O'Neil becomes 'O''Neil'.
                cValue(1) = "ItemNumber = " & "'" & Replace(ItemNumber.Text, "'", "''") & "'"
            Else
                cValue(1) = "ItemNumber  = NULL"
            End If

            If Trim(PartNumber.Text) <> "" Then
                cValue(2) = "PartNumber = " & "'" & Replace(PartNumber.Text, "'", "''") & "'"
            Else
                cValue(2) = "PartNumber  = NULL"
            End If

            If Trim(Description.Text) <> "" Then
                cValue(3) = "Description = " & "'" & Replace(Description.Text, "'", "''") & "'"
            Else
                cValue(3) = "Description  = NULL"
            End If

            If Not IsNothing(Status.SelectedItem) Then
                cValue(4) = "Status = " & "'" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
            Else
                ' With no status selected, an empty string is stored rather than NULL.
                cValue(4) = "Status = ''"
            End If

            If Trim(QuantityRequested.Text) <> "" Then
                ' Commas become dots before quoting, so a decimal-comma entry "2,5" is stored as
                ' '2.5'. The same conversion is applied to cost, amount, received quantity and
                ' received cost.
                cValue(5) = "QuantityRequested = " & "'" & Replace(Replace(QuantityRequested.Text, ",", "."), "'", "''") & "'"
            Else
                cValue(5) = "QuantityRequested  = NULL"
            End If

            If Trim(ItemCost.Text) <> "" Then
                cValue(6) = "ItemCost = " & "'" & Replace(Replace(ItemCost.Text, ",", "."), "'", "''") & "'"
            Else
                cValue(6) = "ItemCost = NULL"
            End If

            If Trim(LineItemAmount.Text) <> "" Then
                cValue(7) = "Amount = " & "'" & Replace(Replace(LineItemAmount.Text, ",", "."), "'", "''") & "'"
            Else
                cValue(7) = "Amount = NULL"
            End If

            If Trim(DateReceived.Text) <> "" Then
                cValue(8) = "DateReceived = " & "'" & Replace(DateReceived.Text, "'", "''") & "'"
            Else
                cValue(8) = "DateReceived = NULL"
            End If

            If Trim(ReceivedBy.Text) <> "" Then
                cValue(9) = "ReceivedBy = " & "'" & Replace(ReceivedBy.Text, "'", "''") & "'"
            Else
                cValue(9) = "ReceivedBy = NULL"
            End If

            If Trim(QuantityReceived.Text) <> "" Then
                cValue(10) = "QuantityReceived = " & "'" & Replace(Replace(QuantityReceived.Text, ",", "."), "'", "''") & "'"
            Else
                cValue(10) = "QuantityReceived = NULL"
            End If

            If Trim(ReceivedCost.Text) <> "" Then
                cValue(11) = "ReceivedCost = " & "'" & Replace(Replace(ReceivedCost.Text, ",", "."), "'", "''") & "'"
            Else
                cValue(11) = "ReceivedCost = NULL"
            End If

            cValue(12) = "EAModule = 'PurchaseOrder'"

            cValue(13) = "Submitter = " & "'" & Replace(Session("LoginID"), "'", "''") & "'"

            Dim dtNow As Date = Now
            ' Date parts are joined without zero padding, so single-digit months, days or times
            ' appear as one digit. The same string is reused for CreateDate and LastModifiedDate,
            ' so both are identical.
            strDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

            cValue(14) = "CreateDate = " & "'" & strDate & "'"

            cValue(15) = "LastModifiedBy = " & "'" & Replace(Session("LoginID"), "'", "''") & "'"

            cValue(16) = "LastModifiedDate = " & "'" & strDate & "'"


            cValue(17) = "CompanyName = " & "'" & Replace(CompanyDropDownList.SelectedItem.Text, "'", "''") & "'"

            Dim companyNumber As Long
            ' The company value goes in unquoted and formatted with the invariant culture. A value
            ' that does not parse as Long is stored as NULL.
            If Long.TryParse(CompanyDropDownList.SelectedItem.Value, companyNumber) Then
                cValue(18) = "CompanyID = " & companyNumber.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Else
                cValue(18) = "CompanyID = NULL"
            End If

            ' Each tier value is trimmed after its quotes are doubled, and an empty box is stored
            ' as '' rather than NULL.
            cValue(19) = "Tier1 = " & "'" & Trim(Replace(Product.Text, "'", "''")) & "'"

            cValue(20) = "Tier2 = " & "'" & Trim(Replace(Version.Text, "'", "''")) & "'"

            cValue(21) = "Tier3 = " & "'" & Trim(Replace(Platform.Text, "'", "''")) & "'"

            cValue(22) = "Tier4 = " & "'" & Trim(Replace(Database.Text, "'", "''")) & "'"


            ' An empty DBID means the form is not editing an existing row, so a new one is saved.
            ' Otherwise the row identified by DBID is updated.
            If DBID.Text = "" Then


                Dim oLineItem
                oLineItem = CreateObject("EasyAccess.biz")
                retVal = oLineItem.EASave("LineItem", "LineItemID", cValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oLineItem = Nothing

                ' Drops the session's line-item lock key once the save has run.
                Call Session.Remove("RecordLockLineItemID")

                Dim oLineItemQuery
                oLineItemQuery = CreateObject("EasyAccess.biz")
                ' The value returned by EASave is used as the new row's LineItemID and negated.
                ' For example, 42 produces "Update LineItem Set LineItemID = -42 Where LineItemID
                ' = 42".
                retVal = oLineItemQuery.EASQL("Update LineItem Set LineItemID = -" & retVal & " Where LineItemID = " & retVal, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oLineItemQuery = Nothing
            Else
                Dim lineItemNumber As Long
                ' A non-numeric DBID leaves the handler without saving and without clearing the
                ' form.
                If Not Long.TryParse(DBID.Text, lineItemNumber) Then
                    Exit Sub
                End If
                ' The where clause uses the parsed number, while the raw DBID text is passed
                ' separately as the first argument to EAUpdate.
                lineItemWhereClause = "LineItemID = " & lineItemNumber.ToString(System.Globalization.CultureInfo.InvariantCulture)

                Dim LineItemID As Object
                LineItemID = DBID.Text

                Dim oLineItem
                oLineItem = CreateObject("EasyAccess.biz")
                retVal = oLineItem.EAUpdate(LineItemID, "LineItem", lineItemWhereClause, Session("LoginID"), cValue, Session("LoginType"), Session("LoginID"), Session.SessionID)
                oLineItem = Nothing
            End If

            ' After a save the entry fields and DBID are cleared, so the next click creates a new
            ' row.
            ItemNumber.Text = ""
            PartNumber.Text = ""
            Description.Text = ""
            QuantityRequested.Text = ""
            ItemCost.Text = ""
            If Not IsNothing(Status.SelectedItem) Then
                ' Blanks the first status item's text and value, then deselects the current item.
                Status.Items(0).Text = ""
                Status.Items(0).Value = ""
                Status.SelectedItem.Selected = False
            End If
            LineItemAmount.Text = ""
            DateReceived.Text = ""
            ReceivedBy.Text = ""
            QuantityReceived.Text = ""
            ReceivedCost.Text = ""
            DBID.Text = ""
            AddLineItem.Text = Application.Item("Item") (Session("Language") & " Add Line Item")
            RemoveLineItem.Text = Application.Item("Item") (Session("Language") & " Remove Line Item")
            RemoveLineItem.Enabled = True
            Yes.Enabled = False
            No.Enabled = False
            ' Clears the selected item, the highlighted item and the grid page kept in session, so
            ' the next bind starts without a selection.
            Session.Remove("SelectedCatalogueLineItem")
            Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
            Session.Remove("PurchaseOrderCatalogueItemDatagridPage")



            Dim rs As New ADODB.Recordset
            ' The product list is rebuilt with a leading blank entry followed by each distinct
            ' Tier1 value, skipping nulls and empty strings.
            ProductDropDown.Items.Clear()
            ProductDropDown.Items.Add("")

            Dim oLineItemList
            oLineItemList = CreateObject("EasyAccess.biz")
            rs = oLineItemList.EASelect("select Distinct Tier1 from LineItem ", Session("LoginType"), Session("LoginID"), Session.SessionID)
            ' MoveFirst is only attempted when the recordset has rows.
            If Not rs.EOF Then
                rs.MoveFirst()
            End If
            Do Until rs.EOF
                If IsDBNull(rs.Fields("Tier1").Value) = False Then
                    If rs.Fields("Tier1").Value <> "" Then
                        ProductDropDown.Items.Add(rs.Fields("Tier1").Value)
                    End If 'If rs.Fields("Tier1").Value <> "" Then
                End If 'If IsDBNull(rs.Fields("Tier1").Value) = False Then

                rs.MoveNext()
            Loop
            rs.Close()
            oLineItemList = Nothing

            ' The version, platform and database lists are reset to a single blank entry.
            VersionDropDown.Items.Clear()
            VersionDropDown.Items.Add("")

            PlatformDropDown.Items.Clear()
            PlatformDropDown.Items.Add("")

            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")

            Product.Text = ""
            Version.Text = ""
            Platform.Text = ""
            Database.Text = ""

            ' Guarantees at least one item so that setting SelectedIndex to 0 is valid before its
            ' text is blanked.
            If CompanyDropDownList.Items.Count < 1 Then
                CompanyDropDownList.Items.Add("")
            End If
            CompanyDropDownList.SelectedIndex = 0
            CompanyDropDownList.SelectedItem.Text = ""

            Call BindData()
        End If
        ' Stops here so a successful run does not fall into the error handler.
        Exit Sub

ErrorHandler:
        ' Quotes in the error text are doubled and CR/LF are turned into spaces, so the message
        ' stays inside a single-line VBScript string literal.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
    End Sub

    Protected Sub ShowItemCatalogue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowItemCatalogue.Click
        If Session("Tracing") = "False" Then
            'do not trap errors
        Else
            On Error GoTo ErrorHandler
        End If
        ' The flag is removed before being added again, so it ends up set to True. The selection
        ' keys are then cleared before the redirect reloads the page.
        Call Session.Remove("ShowItemCatalogue")
        Call Session.Add("ShowItemCatalogue", True)
        Call Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Call Session.Remove("SelectedCatalogueLineItem")
        Call Session.Remove("SelectedCatalogueLineItem")
        Call Session.Remove("PurchaseOrderCatalogueHighlightedLineItem")
        Call Session.Remove("PurchaseOrderCatalogueItemDatagridPage")
        Response.Redirect("PurchaseOrderCatalogue.aspx")

ErrorHandler:
    End Sub

End Class
