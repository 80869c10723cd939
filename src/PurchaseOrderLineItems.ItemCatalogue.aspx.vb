' Handles the purchase order line item page's navigation buttons, form clearing, two-step removal
' confirmation, line amount calculation, saving the form as a catalogue item, and switching
' between the catalogue, favourites and line item views. The page's state lives in Session:
' ShowItemCatalogue and ShowMyFavorites pick the view, while SelectedLineItem, HighlightedLineItem
' and PurchaseOrderLineitemDatagridPage track the grid. Most handlers change those keys and then
' redirect back to PurchaseOrderLineItems.aspx, so the reloaded page is built from the new values.
' Database work goes through a late-bound "EasyAccess.biz" object created with CreateObject. When
' Session("Tracing") is the string "False", errors jump to a shared pattern that logs, stores the
' message and redirects to BizError.aspx; otherwise they are raised normally.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web

Partial Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These three navigation handlers have no error trap, and Response.Redirect without a second
    ''' argument ends the response at once.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Response.Redirect("PurchaseOrderSearch.aspx")
    End Sub 'SearchButton_Click

    Private Sub WorklogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WorklogButton.Click
        Response.Redirect("LineItems.aspx")
    End Sub 'WorklogButton_Click

    Private Sub ReportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportButton.Click
        Response.Redirect("RequisitionConsole.aspx")
    End Sub 'ReportButton_Click

    'This event occurs when the user clicks on ‘My Purchase Orders’. It redirects the user accordingly.
    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        ' The error trap is set only when Tracing is exactly "False"; a missing Tracing value
        ' compares as an empty string, so the trap stays off and errors are raised normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Session.Add replaces an existing key, so the Remove before it does not change the
        ' result; the stored value is the string "True", not a Boolean.
        Session.Remove("MyPurchaseOrderRedirect")
        Session.Add("MyPurchaseOrderRedirect", "True")
        ' Passing False lets the response finish instead of aborting the thread, so the redirect
        ' cannot itself trip the error trap, and Exit Sub then skips the handler block.
        Response.Redirect("PurchaseOrderSearch.aspx", False)
        Exit Sub
ErrorHandler:
        ' Logs the error with the customer user and account, the current method name, session ID,
        ' URL and client address, then puts the description in Session("Error") for BizError.aspx;
        ' every handler below repeats this block.
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub


    'This event occurs when the user clicks on ‘My Pending Purchase Orders’ on the side navigation bar. It redirects the user accordingly.
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' Same pattern as the purchase orders link, but it sets the pending-orders flag instead.
        Session.Remove("MyPendingPurchaseOrderRedirect")
        Session.Add("MyPendingPurchaseOrderRedirect", "True")
        Response.Redirect("PurchaseOrderSearch.aspx", False)
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub

    Protected Sub Clear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clear.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' ClearFields already resets both view flags and rebinds the grid; the flags are set again
        ' here and the page is reloaded, so the new request starts from the cleared session state.
        ClearFields()
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)
        Response.Redirect("PurchaseOrderLineItems.aspx", False)
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub

    ''' <summary>
    ''' Resets the entry form, the removal confirmation buttons and the grid selection, then
    ''' rebinds, leaving the page in the plain line item view.
    ''' </summary>
    Protected Sub ClearFields()
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler

        ItemNumber.Text = ""
        PartNumber.Text = ""
        Description.Text = ""
        QuantityRequested.Text = ""
        ItemCost.Text = ""

        ' The first Status entry has its text and value blanked rather than being removed, then
        ' the selection is cleared; if nothing is selected the list is left alone.
        If Not IsNothing(Status.SelectedItem) Then
            Status.Items.Item(0).Text = ""
            Status.Items.Item(0).Value = ""
            Status.SelectedItem.Selected = False
        End If

        LineItemAmount.Text = ""
        DateReceived.Text = ""
        ReceivedBy.Text = ""
        QuantityReceived.Text = ""
        ReceivedCost.Text = ""
        DBID.Text = ""

        ' Captions are looked up in Application by the session language, a space and the English
        ' text, so a Language of "FR" reads the key "FR Add Line Item(s)".
        AddLineItem.Text = Application.Item(Session("Language") & " Add Line Item(s)")
        RemoveLineItem.Text = Application.Item(Session("Language") & " Remove Line Item")
        RemoveLineItem.Enabled = True


        ' Disabling Yes and No cancels any removal confirmation started by RemoveLineItem_Click.
        Yes.Enabled = False
        No.Enabled = False

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")

        ' Dropping the stored grid page sends the next bind back to the grid's default page.
        Session.Remove("PurchaseOrderLineitemDatagridPage")
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        BindData()
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")

    End Sub

    ''' <summary>
    ''' First step of removal: nothing is deleted here; after checking that something is selected,
    ''' the page switches into a confirmation state in which only Yes or No can be clicked.
    ''' </summary>
    Protected Sub RemoveLineItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveLineItem.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' This redirect ends the response immediately, so nothing below runs for an expired
        ' session.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' In the line item view a loaded item is shown by a non-empty DBID; the check is skipped
        ' in the catalogue and favourites views, and a missing flag compares equal to False.
        If DBID.Text = "" And Session("ShowItemCatalogue") = False And Session("ShowMyFavorites") = False Then
            ' The message is sent as a client-side VBScript MsgBox by putting a script block into
            ' the ErrorMessage label, with the localized text and the session's MsgBoxTitle
            ' inserted inside quotes.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' In the favourites view at least one row's CheckBox1 must be ticked; each row must
        ' contain that control, because a Nothing result makes the Checked access raise an error
        ' that goes to the handler.
        If Session("ShowMyFavorites") = True Then
            Dim ItemFound As Boolean = False
            Dim Myitem As DataGridItem
            Dim Mycheckbox As CheckBox
            For Each Myitem In DataGrid1.Items
                Mycheckbox = DirectCast(Myitem.FindControl("CheckBox1"), CheckBox)

                If Mycheckbox.Checked Then
                    ItemFound = True
                End If
            Next
            If ItemFound = False Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a line item to delete") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
                Exit Sub
            End If
        End If

        ' The button shows the confirmation caption and is disabled, so it stays locked until
        ' No_Click or ClearFields restores it.
        RemoveLineItem.Text = Application.Item(Session("Language") & " Are you sure?")
        RemoveLineItem.Enabled = False

        Yes.Enabled = True
        No.Enabled = True
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub
    ''' <summary>
    ''' Undoes the confirmation state from RemoveLineItem_Click, restoring the same captions and
    ''' button states as ClearFields.
    ''' </summary>
    Protected Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        RemoveLineItem.Text = Application.Item(Session("Language") & " Remove Line Item")
        ' RemoveLineItem is enabled again after No.
        RemoveLineItem.Enabled = True

        Yes.Enabled = False
        No.Enabled = False
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub
    ''' <summary>
    ''' The amount is recalculated only when both fields are non-empty and numeric; VB converts the
    ''' strings implicitly, so with a dot decimal separator "3" and "2.50" give "7.5".
    ''' </summary>
    Protected Sub ItemCost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemCost.TextChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If QuantityRequested.Text <> "" And IsNumeric(QuantityRequested.Text) And ItemCost.Text <> "" And IsNumeric(ItemCost.Text) Then
            LineItemAmount.Text = QuantityRequested.Text * ItemCost.Text
        End If
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub

    ''' <summary>
    ''' Same calculation as ItemCost_TextChanged, so a change to either field updates the amount;
    ''' keep both handlers in step.
    ''' </summary>
    Protected Sub QuantityRequested_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuantityRequested.TextChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        If QuantityRequested.Text <> "" And IsNumeric(QuantityRequested.Text) And ItemCost.Text <> "" And IsNumeric(ItemCost.Text) Then
            LineItemAmount.Text = QuantityRequested.Text * ItemCost.Text
        End If
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub
    ''' <summary>
    ''' Builds an array of "Column = value" SQL fragments from the form, saves it as a LineItem row
    ''' with no purchase order, and then negates the new row's LineItemID.
    ''' </summary>
    Protected Sub AddToCatalogue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToCatalogue.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Dim strSQL As String
        Dim strRequestDate As String
        Dim bizObject As Object
        Dim ID As Object
        Dim Arraylist() As Object

        ' Item Number and Part Number are both required; each check shows its own MsgBox and stops
        ' before anything is saved.
        If Trim(ItemNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Item Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If Trim(PartNumber.Text) = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please enter the Part Number.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Slots 0 to 255 exist, but only 0 to 17 are filled below; the rest stay Nothing, and slot
        ' 12 does too when there is no supplier.
        ReDim Arraylist(255)
        Arraylist.SetValue("PurchaseOrderID = NULL", 0)

        If Trim(ItemNumber.Text) <> "" Then
            ' Each text value is wrapped in single quotes with embedded quotes doubled, so O'Neil
            ' becomes 'O''Neil'.
            Arraylist.SetValue("ItemNumber = '" + Replace(ItemNumber.Text, "'", "''") + "'", 1)
        Else
            Arraylist.SetValue("ItemNumber  = NULL", 1)
        End If

        If Trim(PartNumber.Text) <> "" Then
            Arraylist.SetValue("PartNumber = '" + Replace(PartNumber.Text, "'", "''") + "'", 2)
        Else
            Arraylist.SetValue("PartNumber  = NULL", 2)
        End If

        If Trim(Description.Text) <> "" Then
            Arraylist.SetValue("Description = '" + Replace(Description.Text, "'", "''") + "'", 3)
        Else
            Arraylist.SetValue("Description  = NULL", 3)
        End If


        ' Status takes the selected item's display text, not its value, and is stored as an empty
        ' string rather than NULL when nothing is selected.
        If Not IsNothing(Status.SelectedItem) Then
            Arraylist.SetValue("Status = '" + Replace(Status.SelectedItem.Text, "'", "''") + "'", 4)
        Else
            Arraylist.SetValue("Status = ''", 4)
        End If

        If Trim(QuantityRequested.Text) <> "" Then
            ' Commas in quantities become dots, so "2,5" is stored as '2.5'; ItemCost, Amount and
            ' ReceivedCost are passed on without this conversion.
            Arraylist.SetValue("QuantityRequested = '" + Replace(Replace(QuantityRequested.Text, ",", "."), "'", "''") + "'", 5)
        Else
            Arraylist.SetValue("QuantityRequested  = NULL", 5)
        End If

        If Trim(ItemCost.Text) <> "" Then
            Arraylist.SetValue("ItemCost = '" + Replace(ItemCost.Text, "'", "''") + "'", 6)
        Else
            Arraylist.SetValue("ItemCost = NULL", 6)
        End If

        If Trim(LineItemAmount.Text) <> "" Then
            Arraylist.SetValue("Amount = '" + Replace(LineItemAmount.Text, "'", "''") + "'", 7)
        Else
            Arraylist.SetValue("Amount = NULL", 7)
        End If

        If Trim(DateReceived.Text) <> "" Then
            Arraylist.SetValue("DateReceived = '" + Replace(DateReceived.Text, "'", "''") + "'", 8)
        Else
            Arraylist.SetValue("DateReceived = NULL", 8)
        End If

        If Trim(ReceivedBy.Text) <> "" Then
            Arraylist.SetValue("ReceivedBy = '" + Replace(ReceivedBy.Text, "'", "''") + "'", 9)
        Else
            Arraylist.SetValue("ReceivedBy = NULL", 9)
        End If

        If Trim(QuantityReceived.Text) <> "" Then
            Arraylist.SetValue("QuantityReceived = '" + Replace(Replace(QuantityReceived.Text, ",", "."), "'", "''") + "'", 10)
        Else
            Arraylist.SetValue("QuantityReceived = NULL", 10)
        End If

        If Trim(ReceivedCost.Text) <> "" Then
            Arraylist.SetValue("ReceivedCost = '" + Replace(ReceivedCost.Text, "'", "''") + "'", 11)
        Else
            Arraylist.SetValue("ReceivedCost = NULL", 11)
        End If

        ' CompanyName is written only when a non-empty supplier is in session.
        If Not IsNothing(Session("PurchaseOrderSupplier")) AndAlso Len(Session("PurchaseOrderSupplier")) > 0 Then
            Arraylist.SetValue("CompanyName = '" + Replace(Session("PurchaseOrderSupplier"), "'", "''") + "'", 12)
        End If

        Arraylist.SetValue("EAModule = 'PurchaseOrder'", 13)
        Arraylist.SetValue("Submitter = '" + Replace(Session("LoginID"), "'", "''") + "'", 14)

        Dim dtNow As Date = Now()
        ' The date parts are not zero-padded, so minute 5 and second 3 appear as ":5:3"; the same
        ' string is used for both CreateDate and LastModifiedDate.
        strRequestDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
        Arraylist.SetValue("CreateDate = '" + strRequestDate + "'", 15)
        Arraylist.SetValue("LastModifiedBy = '" + Replace(Session("LoginID"), "'", "''") + "'", 16)

        Arraylist.SetValue("LastModifiedDate = '" + strRequestDate + "'", 17)

        bizObject = CreateObject("EasyAccess.biz")

        ' EASave returns the new LineItemID, which the update below uses.
        ID = bizObject.EASave("LineItem", "LineItemID", Arraylist, Session("LoginType"), Session("LoginID"), Session.SessionID)

        bizObject = Nothing

        Session.Remove("RecordLockLineItemID")
        bizObject = CreateObject("EasyAccess.biz")

        ' The saved row's key becomes its negative; an ID of 57 gives "Update LineItem Set
        ' LineItemID = -57 Where LineItemID = 57".
        strSQL = "Update LineItem Set LineItemID = -" & ID & " Where LineItemID = " & ID

        ' ID is overwritten by EASQL's return value and is not read afterwards.
        ID = bizObject.EASQL(strSQL, Session("LoginType"), Session("LoginID"), Session.SessionID)

        bizObject = Nothing
        ' The caption changes to Modify once the item exists, before the grid is rebound.
        AddLineItem.Text = Application.Item(Session("Language") & " Modify Line Item")
        BindData()
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")

    End Sub
    ''' <summary>
    ''' Turns on the catalogue view and turns off favourites, so at most one of the two flags is
    ''' True after this handler, then drops the selection and grid page before reloading.
    ''' </summary>
    Protected Sub ShowItemCatalogue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowItemCatalogue.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        Response.Redirect("PurchaseOrderLineItems.aspx", False)
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub
    ''' <summary>
    ''' Sets both view flags to False to return to the purchase order's line items, then clears the
    ''' selection and grid page and reloads like ShowItemCatalogue_Click.
    ''' </summary>
    Protected Sub ShowPOLineItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowPOLineItems.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        Response.Redirect("PurchaseOrderLineItems.aspx", False)
        Exit Sub
ErrorHandler:
        ErrorHandler.LogCustomer(Application("ErrorLog"), Err.Description, Err.Source, Err.Number, Session("CustomerUserID"), Session("CustomerAccountID"), System.Reflection.MethodInfo.GetCurrentMethod.Name, Session.SessionID, HttpContext.Current.Request.Url.ToString, HttpContext.Current.Request.UserHostAddress)
        HttpContext.Current.Session.Add("Error", Err.Description)
        Response.Redirect("BizError.aspx")
    End Sub

    ''' <summary>
    ''' Asks the biz object whether the agent holds the permission for the module; with the error
    ''' trap on, any failure jumps to the label just before End Function and returns False without
    ''' logging.
    ''' </summary>
    Public Function CheckPermissions(ByVal AgentID As String, ByVal PermissionType As String, ByVal EAModule As String) As Boolean
        If Session("Tracing") = "False" Then On Error GoTo ErrorHandler
        ' For LDAP logins the permission check uses the login type string as the agent ID instead
        ' of the ID that was passed in.
        If Session("LoginType") = "LDAP-Agent" Then
            AgentID = "LDAP-Agent"
        End If
        If Session("LoginType") = "LDAP-Contact" Then
            AgentID = "LDAP-Contact"
        End If

        Dim HasPermission As Boolean
        Dim bizObject As Object = CreateObject("EasyAccess.biz")

        HasPermission = bizObject.CheckPermissions(AgentID, PermissionType, EAModule, Session("LoginType"), Session("LoginID"), Session.SessionID)
        CheckPermissions = HasPermission

        bizObject = Nothing
' Successful calls also pass through this label; it does nothing, so the result set above is
' returned.
ErrorHandler:
    End Function


End Class 'PurchaseOrderLineItems
