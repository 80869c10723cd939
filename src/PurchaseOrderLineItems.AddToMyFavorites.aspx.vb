' Code-behind for a purchase-order line item page that narrows a four-level LineItem catalogue
' with cascading dropdowns and adds checked grid rows to the current user's favorites. Choosing a
' version fills the platform list from distinct Tier3 values, and choosing a platform fills the
' database list from distinct Tier4 values. Each filter change sets session flags to show the item
' catalogue, clears selection and paging keys, and rebinds the grid through BindData. Adding
' favorites first resolves the user's numeric agent or contact ID. It then saves one Association
' record per checked row, switches the session flags to the favorites view and reloads the page.
Imports System.Data.Odbc
Imports ADODB

Partial Public Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

#Region "VersionDropDown_SelectedIndexChanged"

    ''' <summary>
    ''' Fills the platform list from the product (Tier1) and version (Tier2) selections. The
    ''' database list is emptied here because its values depend on the platform chosen next.
    ''' </summary>
    Protected Sub VersionDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VersionDropDown.SelectedIndexChanged
        ' On Error is set only when the Tracing session value is "False". An error then jumps to
        ' Error_Handler and exits silently, keeping whatever was already changed. Otherwise
        ' runtime errors propagate normally.
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Dim obj As Object, objRecordset As New Recordset

        obj = CreateObject("EasyAccess.biz")
        With obj
            ' Replace doubles single quotes so the text stays inside its SQL literal, for example
            ' O'Neil becomes O''Neil.
            objRecordset = .EASelect("select Distinct Tier3 from LineItem where Tier1 = '" & Replace(Me.ProductDropDown.SelectedItem.Text, "'", "''") & "' and Tier2 = '" & Replace(Me.VersionDropDown.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        ' An empty result resets both lower lists to the blank entry and leaves the session
        ' flags and the grid as they were.
        If objRecordset.EOF = True Then
            PlatformDropDown.Items.Clear()
            PlatformDropDown.Items.Add("")
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            objRecordset.Close()
            obj = Nothing
            Exit Sub
        End If

        ' A blank first entry is kept so no real platform is selected until the user picks one.
        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        'add the records in the recordset to the Platform dropdown
        If objRecordset.EOF <> True Then objRecordset.MoveFirst()
        Do While Not objRecordset.EOF

            ' Null and empty Tier3 values are skipped, so only non-blank platforms are listed.
            If IsDBNull(objRecordset.Fields("Tier3").Value) <> True AndAlso objRecordset.Fields("Tier3").Value <> "" Then
                PlatformDropDown.Items.Add(objRecordset.Fields("Tier3").Value)
            End If
            objRecordset.MoveNext()
        Loop

        objRecordset.Close()
        obj = Nothing

        ' Remove followed by Add replaces each flag, telling the page to show the catalogue grid
        ' rather than the favorites view.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        ' Drops the stored selection, highlight and grid page state from the previous filter
        ' before BindData rebuilds the grid.
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        ' Reached only when the query returned rows, because the empty case exits earlier without
        ' rebinding.
        BindData()

' Normal flow also falls through to this label, which just exits.
Error_Handler:
        Exit Sub
    End Sub

#End Region

#Region "PlatformDropDown_SelectedIndexChanged"

    ''' <summary>
    ''' Fills the database list from distinct Tier4 values matching all three upper selections.
    ''' </summary>
    Protected Sub PlatformDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlatformDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        ' A missing LoggedIn value redirects to the login page with a timeout flag before any
        ' query runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim obj As Object, objRecordset As New Recordset

        obj = CreateObject("EasyAccess.biz")
        With obj
            objRecordset = .EASelect("select Distinct Tier4 from LineItem where Tier1 = '" & Replace(Me.ProductDropDown.SelectedItem.Text, "'", "''") & "' and Tier2 = '" & Replace(Me.VersionDropDown.SelectedItem.Text, "'", "''") & "' and Tier3 = '" & Replace(Me.PlatformDropDown.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
        End With

        ' On an empty result only the database list is reset, and the platform list keeps its
        ' current choice.
        If objRecordset.EOF = True Then
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            objRecordset.Close()
            obj = Nothing
            Exit Sub
        End If

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        'add the records in the recordset to the Database dropdown
        If objRecordset.EOF <> True Then objRecordset.MoveFirst()
        Do While Not objRecordset.EOF

            If IsDBNull(objRecordset.Fields("Tier4").Value) <> True AndAlso objRecordset.Fields("Tier4").Value <> "" Then
                DatabaseDropDown.Items.Add(objRecordset.Fields("Tier4").Value)
            End If
            objRecordset.MoveNext()
        Loop

        objRecordset.Close()
        obj = Nothing

        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        BindData()

Error_Handler:
        Exit Sub
    End Sub

#End Region

#Region "AddToMyFavorites_Click"
    ''' <summary>
    ''' Saves every checked grid row as a favorite Association owned by the logged-in agent or
    ''' contact, then shows the favorites view.
    ''' </summary>
    Protected Sub AddToMyFavorites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToMyFavorites.Click
        If Session("Tracing") = "False" Then On Error GoTo Error_Handler

        Dim strQuery(255) As Object
        Dim bizObject As Object, obj As Object, objResult As Object
        Dim EAModuleID As Integer, objRecordset As New Recordset
        Dim CheckBox1 As System.Web.UI.WebControls.CheckBox, Textbox1 As System.Web.UI.WebControls.TextBox, strOrderBy As String, MyItem As System.Web.UI.WebControls.DataGridItem, i As Integer
        Dim strCheckQuery(255)
        Dim SomeChecked As Boolean
        Dim iLoop As Integer

        ' Agents are looked up in Agents by AgentID and others in Contact by ContactID. EAModuleID
        ' stays 0 when no row or a null ID comes back.
        If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then

            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                objRecordset = .EAGet("Agents", "AgentIDInt", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 1, "AgentIDInt Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            If objRecordset.EOF <> True Then
                objRecordset.MoveFirst()
                If IsDBNull(objRecordset.Fields("AgentIDInt").Value) <> True Then
                    EAModuleID = objRecordset.Fields("AgentIDInt").Value
                End If
            End If

            objRecordset.Close()
            bizObject = Nothing

        Else

            bizObject = CreateObject("EasyAccess.biz")
            With bizObject
                objRecordset = .EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            End With

            If objRecordset.EOF <> True Then
                objRecordset.MoveFirst()
                If IsDBNull(objRecordset.Fields("Contact_ID").Value) <> True Then
                    EAModuleID = objRecordset.Fields("Contact_ID").Value
                End If
            End If

            objRecordset.Close()
            bizObject = Nothing

        End If

        'Check that the user has selected an item to add 
        i = 1

        ' The first pass only detects whether any box is checked, so nothing is saved when the
        ' selection is empty.
        For Each MyItem In DataGrid1.Items

            CheckBox1 = DirectCast(MyItem.FindControl("CheckBox1"), System.Web.UI.WebControls.CheckBox)
            Textbox1 = DirectCast(MyItem.FindControl("TextBox1"), System.Web.UI.WebControls.TextBox)

            If CheckBox1.Checked = True Then SomeChecked = True

        Next MyItem

        If SomeChecked = False Then
            ' Writes a client-side VBScript MsgBox into the page. Its text comes from Application
            ' state, keyed by the session language followed by the English message.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select at least one item to add to your favorites using the Checkbox.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
            Exit Sub
        End If

        If SomeChecked = True Then

            For Each MyItem In DataGrid1.Items

                CheckBox1 = DirectCast(MyItem.FindControl("CheckBox1"), System.Web.UI.WebControls.CheckBox)
                Textbox1 = DirectCast(MyItem.FindControl("TextBox1"), System.Web.UI.WebControls.TextBox)

                ' Each checked row causes its own save call, so three checked rows create three
                ' Association records.
                If CheckBox1.Checked = True Then

                    Dim dtNow As Date = Now
                    ' Parts are not zero-padded, so a time of 9:05:03 is written as 9:5:3.
                    Dim strDate As String = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    ' strQuery holds "Field = value" pairs, and only slots 0 to 11 are filled for
                    ' the save.
                    strQuery(0) = "PrimaryAssociationType = 'My Favorites'"

                    strQuery(1) = "SecondaryAssociationType = 'My Favorites'"

                    strQuery(2) = "EAModuleID = " & EAModuleID

                    If Session("LoginType") = "Agent" Or Session("LoginType") = "LDAP-Agent" Then
                        strQuery(3) = "EAModule = 'Agent'"
                    Else
                        strQuery(3) = "EAModule = 'Contact'"
                    End If

                    strQuery(4) = "SecondaryDescription = 'My Favorite Line Items'"

                    ' Cell 8 is parsed as an integer with the invariant culture. Non-numeric text
                    ' throws, and with tracing off this exits after earlier checked rows were
                    ' already saved.
                    strQuery(5) = "AssociatedEAModuleID = " & Long.Parse(Trim(MyItem.Cells(8).Text), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)

                    strQuery(6) = "AssociatedEAModule = 'LineItem'"

                    strQuery(7) = "PrimaryDescription = 'My Favorites'"

                    ' Status and Description come from single page controls, so every row saved in
                    ' one click shares them.
                    strQuery(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"

                    strQuery(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"

                    strQuery(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"

                    strDate = ""
                    ' Built again from the same dtNow, so the result equals the earlier string.
                    strDate = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)

                    strQuery(11) = "CreateDate = '" & Trim(strDate) & "'"

                    obj = CreateObject("EasyAccess.biz")
                    With obj
                        objResult = .EASave("Association", "AssociationID", strQuery, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    End With
                    obj = Nothing

                End If

                i = i + 1

            Next MyItem

        End If

        ' Switches the flags so the reloaded page shows favorites instead of the catalogue.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)

        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", True)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")

        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        ' Redirecting to the page itself reloads it fresh, so the grid is rebuilt from the updated
        ' session flags.
        Response.Redirect("PurchaseOrderLineItems.aspx")

Error_Handler:
        Exit Sub
    End Sub
#End Region

End Class
