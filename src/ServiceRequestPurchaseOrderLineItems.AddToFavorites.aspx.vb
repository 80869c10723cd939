' Lets a user narrow a line-item catalogue through linked drop-downs (product, version, platform,
' database) and save checked grid rows as personal favorites. Changing the version fills the
' platform list, and changing the platform fills the database list, each from distinct values of
' the LineItem tier columns that match the parent selections. Each successful handler then sets
' the ShowItemCatalogue and ShowMyFavorites session flags, clears the selected and highlighted
' item and the stored grid page, and calls BindData to redraw. The add handler finds the user's
' numeric ID, writes one Association record for each checked row, and switches the flags so
' favorites are shown.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.UI.WebControls

Partial Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

    Protected Sub VersionDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionDropDown.SelectedIndexChanged
        ' When the Tracing session value is the string "False", any run-time error jumps to
        ' ErrorTrap and the handler ends with no message; with any other value the error surfaces
        ' normally.
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        Dim objBiz
        Dim rs As New ADODB.Recordset

        objBiz = CreateObject("EasyAccess.biz")
        ' Single quotes in the selected texts are doubled so they stay inside the SQL string
        ' literals. Distinct collapses repeated rows, so two rows with the same Tier3 give one
        ' list entry.
        rs = objBiz.EASelect( _
            "select Distinct Tier3 from LineItem where Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "' and Tier2 = '" & Replace(VersionDropDown.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' No platforms for this product and version: both lists are reset to the blank item, and the
        ' session flags and grid are left as they were.
        If rs.EOF Then
            PlatformDropDown.Items.Clear()
            PlatformDropDown.Items.Add("")
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            rs.Close()
            objBiz = Nothing
            Exit Sub
        End If

        ' The blank first entry leaves the list with no real choice selected. The database list is
        ' also emptied because its Tier4 values belonged to the previous version.
        PlatformDropDown.Items.Clear()
        PlatformDropDown.Items.Add("")

        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If rs.EOF = False Then rs.MoveFirst()
        Do While rs.EOF = False
            ' Null and empty Tier3 values are skipped, so a result made only of blanks leaves just
            ' the leading blank item.
            If Not IsDBNull(rs.Fields("Tier3").Value) Then
                If rs.Fields("Tier3").Value <> "" Then
                    PlatformDropDown.Items.Add(rs.Fields("Tier3").Value)
                End If
            End If
            rs.MoveNext()
        Loop

        rs.Close()
        objBiz = Nothing

        ' Each flag is removed and then added again, so it ends with a single fresh value. This
        ' handler selects the catalogue view rather than favorites.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", True)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", False)

        ' The selection, highlight and grid page saved for the previous filter are dropped before
        ' the rebind.
        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        BindData()

' Reached either by falling through after a normal run or by the error jump; in both cases the
' handler ends here.
ErrorTrap:

    End Sub

    Protected Sub PlatformDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlatformDropDown.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        ' When the LoggedIn key is missing, the user is redirected to the login page with a
        ' timeout flag before any query runs.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim objBiz
        Dim rs As New ADODB.Recordset

        objBiz = CreateObject("EasyAccess.biz")
        ' Tier4 values are filtered by all three parent selections, with the same quote doubling
        ' as the platform query.
        rs = objBiz.EASelect( _
            "select Distinct Tier4 from LineItem where Tier1 = '" & Replace(ProductDropDown.SelectedItem.Text, "'", "''") & "' and Tier2 = '" & Replace(VersionDropDown.SelectedItem.Text, "'", "''") & "' and Tier3 = '" & Replace(PlatformDropDown.SelectedItem.Text, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

        ' No databases for this platform: the database list is reset to the blank item, and the
        ' session flags and grid are left unchanged.
        If rs.EOF Then
            DatabaseDropDown.Items.Clear()
            DatabaseDropDown.Items.Add("")
            rs.Close()
            objBiz = Nothing
            Exit Sub
        End If

        ' Only the database list is rebuilt. The platform list is left alone, so the user's
        ' platform choice stays selected.
        DatabaseDropDown.Items.Clear()
        DatabaseDropDown.Items.Add("")

        If rs.EOF = False Then rs.MoveFirst()
        Do While rs.EOF = False
            If Not IsDBNull(rs.Fields("Tier4").Value) Then
                If rs.Fields("Tier4").Value <> "" Then
                    DatabaseDropDown.Items.Add(rs.Fields("Tier4").Value)
                End If
            End If
            rs.MoveNext()
        Loop

        rs.Close()
        objBiz = Nothing

        ' Same view flags and cleanup as the version handler, so either filter change returns the
        ' page to the catalogue view.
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

ErrorTrap:

    End Sub

    Protected Sub AddToMyFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToMyFavorites.Click
        If Session("Tracing") = "False" Then On Error GoTo ErrorTrap

        Dim rs As New ADODB.Recordset
        Dim Criteria(255)
        Dim objBiz
        Dim SaveResult
        Dim AgentInt As Integer

        ' Agents are looked up in the Agents table and all other login types in Contact. AgentInt
        ' keeps its default of 0 if no row is found or the value is null.
        If (Session("LoginType") = "Agent") Or (Session("LoginType") = "LDAP-Agent") Then 'User is an recognized ID in our Agents table
            'Get the current user's AgentIDInt
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EAGet("Agents", "AgentIDInt", "AgentID = '" & Replace(Session("LoginID"), "'", "''") & "'", 1, "AgentIDInt Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                If Not IsDBNull(rs.Fields("AgentIDInt").Value) Then
                    AgentInt = rs.Fields("AgentIDInt").Value
                End If
            End If
            rs.Close()
            objBiz = Nothing
        Else
            objBiz = CreateObject("EasyAccess.biz")
            rs = objBiz.EAGet("Contact", "Contact_ID", "ContactID = '" & Replace(Session("LoginID"), "'", "''") & "'", 1, "ContactID Desc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If rs.EOF = False Then
                rs.MoveFirst()
                If Not IsDBNull(rs.Fields("Contact_ID").Value) Then
                    AgentInt = rs.Fields("Contact_ID").Value
                End If
            End If
            rs.Close()
            objBiz = Nothing
        End If

        Dim Counter As Integer = 1

        'Check to see if the user has selected at least one item from the datagrid
        Dim CheckBox1 As CheckBox
        Dim TextBox1 As TextBox
        Dim ItemSelected As Boolean
        Dim DataGridItem As DataGridItem
        ' This first pass only checks whether any row is ticked; nothing is saved yet.
        For Each DataGridItem In DataGrid1.Items
            CheckBox1 = CType(DataGridItem.FindControl("CheckBox1"), CheckBox)
            TextBox1 = CType(DataGridItem.FindControl("TextBox1"), TextBox)
            If CheckBox1.Checked = True Then
                ItemSelected = True
            End If
        Next

        If ItemSelected = False Then
            ' The message text is read from an Application entry keyed by the session language
            ' plus the English sentence, and it is shown through a client-side VBScript message
            ' box. Session state and the grid are left untouched.
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application(Session("Language") & " Please select at least one item to add to your favorites using the Checkbox.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        If ItemSelected = True Then
            ' This second pass saves one Association record for each checked row.
            For Each DataGridItem In DataGrid1.Items
                CheckBox1 = CType(DataGridItem.FindControl("CheckBox1"), CheckBox)
                TextBox1 = CType(DataGridItem.FindControl("TextBox1"), TextBox)
                If CheckBox1.Checked = True Then
                    Dim DateTime As String

                    Dim dtNow As Date = Now
                    ' The parts are joined without zero padding; for example, hour 9, minute 5 and
                    ' second 3 give "9:5:3". Now is read again for each checked row.
                    DateTime = Year(dtNow) & "-" & Month(dtNow) & "-" & Day(dtNow) & " " & Hour(dtNow) & ":" & Minute(dtNow) & ":" & Second(dtNow)
                    ' Each entry is a "column = value" string passed to EASave. Together they link
                    ' the user (EAModuleID and EAModule) to the line item (AssociatedEAModuleID)
                    ' under the My Favorites association types.
                    Criteria(0) = "PrimaryAssociationType = 'My Favorites'"
                    Criteria(1) = "SecondaryAssociationType = 'My Favorites'"
                    Criteria(2) = "EAModuleID = " & AgentInt
                    If (Session("LoginType") = "Agent") Or (Session("LoginType") = "LDAP-Agent") Then 'User is an recognized ID in our Agents table
                        Criteria(3) = "EAModule = 'Agent'"
                    Else
                        Criteria(3) = "EAModule = 'Contact'"
                    End If
                    Dim LineItemID As String = DataGridItem.Cells(8).Text
                    Criteria(4) = "SecondaryDescription = 'My Favorite Line Items'"
                    ' Grid cell 8 is expected to hold the numeric line item ID. It is inserted
                    ' without quotes, so the grid's columns must keep that ID at this position.
                    Criteria(5) = "AssociatedEAModuleID = " & DataGridItem.Cells(8).Text
                    Criteria(6) = "AssociatedEAModule = 'LineItem'"
                    Criteria(7) = "PrimaryDescription = 'My Favorites'"
                    ' The Status and Description form values are copied onto every record saved in
                    ' this pass.
                    Criteria(8) = "Status = '" & Replace(Status.SelectedItem.Text, "'", "''") & "'"
                    Criteria(9) = "Description = '" & Replace(Description.Text, "'", "''") & "'"
                    Criteria(10) = "Submitter = '" & Replace(Session("LoginID"), "'", "''") & "'"
                    DateTime = ""
                    DateTime = Year(dtNow) & "-" & Month(dtNow) & _
                        "-" & Day(dtNow) & " " & _
                        Hour(dtNow) & ":" & Minute(dtNow) & ":" & _
                        Second(dtNow)
                    ' CreateDate is set from the unpadded timestamp built just above.
                    Criteria(11) = "CreateDate = '" & Trim(DateTime) & "'"
                    objBiz = CreateObject("EasyAccess.biz")
                    ' A new business object is created and released for each saved row.
                    SaveResult = objBiz.EASave("Association", "AssociationID", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
                    objBiz = Nothing
                End If
                Counter = Counter + 1
            Next
        End If

        ' The flags are the reverse of the filter handlers, so the rebind shows favorites instead
        ' of the catalogue.
        Session.Remove("ShowItemCatalogue")
        Session.Add("ShowItemCatalogue", False)
        Session.Remove("ShowMyFavorites")
        Session.Add("ShowMyFavorites", True)

        Session.Remove("HighlightedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("SelectedLineItem")
        Session.Remove("HighlightedLineItem")
        Session.Remove("PurchaseOrderLineitemDatagridPage")

        BindData()

        ' A successful run leaves here, so ErrorTrap below is reached only by the error jump.
        Exit Sub

ErrorTrap:

    End Sub

End Class
