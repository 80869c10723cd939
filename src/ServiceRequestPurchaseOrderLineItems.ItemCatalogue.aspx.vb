Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlTextWriter


Imports System.Security.Cryptography
Imports System.Math

Partial Public Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Goes straight to the search page without setting either of the redirect flags that the two
    ''' link buttons below set.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
    End Sub

    Private Sub WorklogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorklogButton.Click
        'Redirect to Worklog form
        Response.Redirect("LineItems.aspx")
    End Sub

    Private Sub ReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportButton.Click
        'Redirect to Report form
        Response.Redirect("RequisitionConsole.aspx")
    End Sub

    ''' <summary>
    ''' Replaces any earlier MyPurchaseOrderRedirect value with the string "True" and then opens the
    ''' search page. Remove followed by Add makes sure only the new value is held.
    ''' </summary>
    Protected Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' Errors are trapped only when Tracing is exactly "False". With the trap on, any failure
        ' jumps to the empty ErrorHandler label and the click ends with no message. The same
        ' pattern repeats in the handlers below.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Works like LinkButton2_Click but sets the MyPendingPurchaseOrderRedirect flag instead.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("ServiceRequestPurchaseOrderSearch.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' ClearFields already resets both view flags and rebinds the grid. The flags are set again
    ''' here, and the redirect then reloads the page so it renders from the order line item view.
    ''' </summary>
    Protected Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Call ClearFields()
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Puts the entry form back to its blank state. It restores the remove and confirm buttons to
    ''' the same state No_Click leaves them in. It drops the selection and grid page from the
    ''' session, forces the order view and rebinds through BindData.
    ''' </summary>
    Protected Sub ClearFields()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ItemNumber.Text = ""
        PartNumber.Text = ""
        Description.Text = ""
        QuantityRequested.Text = ""
        ItemCost.Text = ""

        ' This only runs when an entry is selected. The first list entry itself is overwritten
        ' with blank text and value, and then the selection is cleared.
        If Not IsNothing(Status.SelectedItem) Then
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
        ' Captions are Application entries keyed by the session language followed by the phrase.
        ' For example, language "EN" looks up "EN Add Line Item(s)".
        AddLineItem.Text = Application(Session("Language") & " Add Line Item(s)")
        RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
        RemoveLineItem.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        ' Without a stored page index, BindData leaves the grid on its current page index instead
        ' of restoring a saved one.
        Session.Remove("PurchaseOrderLineitemDatagridPage")
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        ' Both view flags are now False, so BindData shows the current order's own line items.
        Call BindData()

        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' This is the first step of a two-step delete. It only checks that something is selected and
    ''' then switches the buttons into a confirmation state. Nothing is deleted here.
    ''' </summary>
    Protected Sub RemoveLineItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveLineItem.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' An expired session sends the user to the login page before any session value is relied
        ' on.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim Checkbox1 As CheckBox
        Dim x As DataGridItem

        ' In the order view, a selection means DBID holds an ID. The favourites view needs a
        ' ticked row. The catalogue view passes with no check and goes straight to confirmation.
        ' An unset view flag compares equal to False.
        If DBID.Text = "" And Session("ShowItemCatalogue") = False And Session("ShowMyFavorites") = False Then
            ' The message becomes a client-side VBScript MsgBox that runs when the page renders.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        ElseIf Session("ShowMyFavorites") = True Then
            Dim Checked As Boolean = False
            ' All rows on the current grid page are scanned, and one ticked box is enough. Each
            ' row must contain a control with the ID CheckBox1.
            For Each x In DataGrid1.Items
                Checkbox1 = CType(x.FindControl("CheckBox1"), CheckBox)
                If Checkbox1.Checked Then
                    Checked = True
                End If
            Next
            If Checked = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' In the confirmation state the remove button shows the question and is disabled, and Yes
        ' and No become the only buttons enabled. No_Click reverses this.
        RemoveLineItem.Text = Application(Session("Language") & " Are you sure?")
        RemoveLineItem.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Cancels the delete by restoring the caption and button states that ClearFields also sets.
    ''' </summary>
    Protected Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        RemoveLineItem.Text = Application(Session("Language") & " Remove Line Item")
        RemoveLineItem.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
ErrorHandler:

    End Sub

    Protected Sub ItemCost_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemCost.TextChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' The amount is only recalculated when both fields are non-empty and numeric, and
        ' otherwise the old amount stays. For example, quantity 3 and cost 2.5 give 7.5. The same
        ' logic runs when either field changes.
        If (QuantityRequested.Text <> "" And IsNumeric(QuantityRequested.Text)) AndAlso (ItemCost.Text <> "" And IsNumeric(ItemCost.Text)) Then
            LineItemAmount.Text = CDbl(QuantityRequested.Text) * CDbl(ItemCost.Text)
        End If

        Exit Sub
ErrorHandler:

    End Sub

    Protected Sub QuantityRequested_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuantityRequested.TextChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If (QuantityRequested.Text <> "" And IsNumeric(QuantityRequested.Text)) AndAlso (ItemCost.Text <> "" And IsNumeric(ItemCost.Text)) Then
            LineItemAmount.Text = CDbl(QuantityRequested.Text) * CDbl(ItemCost.Text)
        End If

        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Saves the entry fields as a new LineItem that belongs to no order. It then negates the new
    ''' row's ID, and the negative ID is what BindData's catalogue view filters on (LineItemID &lt;
    ''' 0).
    ''' </summary>
    Protected Sub AddToCatalogue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToCatalogue.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' A value made only of spaces counts as empty. Because of these two checks, the NULL
        ' branches for ItemNumber and PartNumber below are never reached.
        If Trim(ItemNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(PartNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Each slot holds one "Column = value" fragment for EASave. Slots 0 to 17 are filled,
        ' except that slot 12 stays empty when no supplier is set. Every quoted value has its
        ' single quotes doubled.
        Dim arSQL(255) As Object
        Dim obj As Object
        Dim sCreateDate As String
        Dim PurchaseOrderLineItemID As Object

        ' A NULL order ID keeps the row out of every order's line item view, because that view
        ' filters on PurchaseOrderID.
        arSQL(0) = "PurchaseOrderID = NULL"

        If Trim(ItemNumber.Text) <> "" Then
            arSQL(1) = "ItemNumber = '" & Replace(ItemNumber.Text, "'", "''") & "'"
        Else
            arSQL(1) = "ItemNumber  = NULL"
        End If

        If Trim(PartNumber.Text) <> "" Then
            arSQL(2) = "PartNumber = '" & Replace(PartNumber.Text, "'", "''") & "'"
        Else
            arSQL(2) = "PartNumber  = NULL"
        End If

        If Trim(Description.Text) <> "" Then
            arSQL(3) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
        Else
            arSQL(3) = "Description  = NULL"
        End If

        If Not IsNothing(Status.SelectedItem) Then
            ' The selected entry's display text is stored, not its value. With no selection the
            ' status becomes an empty string rather than NULL.
            arSQL(4) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
        Else
            arSQL(4) = "Status = ''"
        End If

        If Trim(QuantityRequested.Text) <> "" Then
            ' Commas in quantities become periods, so "1,5" is stored as "1.5". Cost and amount
            ' fields are stored as typed.
            arSQL(5) = "QuantityRequested = '" & Replace(Replace(QuantityRequested.Text, ",", "."), "'", "''") & "'"
        Else
            arSQL(5) = "QuantityRequested  = NULL"
        End If

        If Trim(ItemCost.Text) <> "" Then
            arSQL(6) = "ItemCost = '" & Replace(ItemCost.Text, "'", "''") & "'"
        Else
            arSQL(6) = "ItemCost = NULL"
        End If

        If Trim(LineItemAmount.Text) <> "" Then
            arSQL(7) = "Amount = '" & Replace(LineItemAmount.Text, "'", "''") & "'"
        Else
            arSQL(7) = "Amount = NULL"
        End If

        If Trim(DateReceived.Text) <> "" Then
            arSQL(8) = "DateReceived = '" & Replace(DateReceived.Text, "'", "''") & "'"
        Else
            arSQL(8) = "DateReceived = NULL"
        End If

        If Trim(ReceivedBy.Text) <> "" Then
            arSQL(9) = "ReceivedBy = '" & Replace(ReceivedBy.Text, "'", "''") & "'"
        Else
            arSQL(9) = "ReceivedBy = NULL"
        End If

        If Trim(QuantityReceived.Text) <> "" Then
            arSQL(10) = "QuantityReceived = '" & Replace(Replace(QuantityReceived.Text, ",", "."), "'", "''") & "'"
        Else
            arSQL(10) = "QuantityReceived = NULL"
        End If

        If Trim(ReceivedCost.Text) <> "" Then
            arSQL(11) = "ReceivedCost = '" & Replace(ReceivedCost.Text, "'", "''") & "'"
        Else
            arSQL(11) = "ReceivedCost = NULL"
        End If

        ' CompanyName is only written when a supplier is in the session. The catalogue view
        ' matches either this supplier or a blank or null company.
        If Not IsNothing(Session("PurchaseOrderSupplier")) AndAlso Len(Session("PurchaseOrderSupplier")) > 0 Then
            arSQL(12) = "CompanyName = '" & Replace(Session("PurchaseOrderSupplier"), "'", "''") & "'"
        End If

        arSQL(13) = "EAModule = 'PurchaseOrder'"

        arSQL(14) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

        Dim dtNow As Date = Now
        ' Parts are not zero-padded, so 9:05:03 becomes "9:5:3". The same string feeds both
        ' CreateDate and LastModifiedDate, so the two always match.
        sCreateDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

        'now use it
        arSQL(15) = "CreateDate = '" & sCreateDate & "'"

        arSQL(16) = "LastModifiedBy = '" & Replace(Session("LoginID"), "'", "''") & "'"
        arSQL(17) = "LastModifiedDate = '" & sCreateDate & "'"

        obj = CreateObject("EasyAccess.biz")
        ' EASave returns the new row's ID, which the next update needs.
        PurchaseOrderLineItemID = obj.EASave("LineItem", "LineItemID", arSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        Session.Remove("RecordLockLineItemID")

        obj = CreateObject("EasyAccess.biz")
        ' Negating the ID marks the row as a catalogue item, for example turning 57 into -57. The
        ' value EASQL returns overwrites the variable but is not used afterwards.
        PurchaseOrderLineItemID = obj.EASQL("Update LineItem Set LineItemID = -" & PurchaseOrderLineItemID & " Where LineItemID = " & PurchaseOrderLineItemID, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        AddLineItem.Text = Application(Session("Language") & " Modify Line Item")

        ' The grid is rebound so the new item shows up if the catalogue view is active.
        BindData()

        Exit Sub
ErrorHandler:
        ' Unlike the other handlers, this one reports the error. Double quotes are doubled, and CR
        ' and LF become spaces, so the text stays inside one VBScript string literal on one line.
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Replace(Replace(Replace(Err.Description, """", """"""), vbCr, " "), vbLf, " ") & " "", vbCritical, """ & Session("MsgBoxTitle") & """</script>"

    End Sub

    ''' <summary>
    ''' Switches to the catalogue view and turns off favourites. Clearing the selection and grid
    ''' page makes the new view open on its first page. The stored sort column number is kept, so it
    ''' is not shifted for the catalogue layout's two extra leading columns. The redirect reloads
    ''' the page so BindData runs with the new flags.
    ''' </summary>
    Protected Sub ShowItemCatalogue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowItemCatalogue.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")
        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Returns to the current order's line items by setting both view flags to False. It clears the
    ''' same selection and page state as ShowItemCatalogue_Click.
    ''' </summary>
    Protected Sub ShowPOLineItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPOLineItems.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")
        Response.Redirect("ServiceRequestPurchaseOrderLineItems.aspx")
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' LDAP logins replace AgentID with their login type, so all LDAP agents share one permission
    ''' identity and all LDAP contacts share another. If an error is trapped, the function returns
    ''' its default of False, so a failure reads as no permission.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If

        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim obj As Object
        obj = CreateObject("EasyAccess.biz")
        CheckPermissions = obj.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing
        Exit Function
ErrorHandler:
    End Function

End Class
