Partial Class AssetSearch
    Inherits System.Web.UI.Page

    Public Sub BindData()
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        Dim myBizObject As Object
        'Checks to make sure the Keyword is valid
        If IsNothing(Session("AssetSearchTabCriteria")) = False AndAlso Trim(Session("AssetSearchTabCriteria")) <> "" Then
            Dim Criteria As String = Session("AssetSearchTabCriteria")
            myBizObject = CreateObject("EasyAccess.biz")
            If Not CBool(myBizObject.CheckCriteria("Asset", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)) Then
                ErrorMessage.Text = "<script language=""vbscript"">MsgBox  " & Chr(34) & " " & Application.Item(Session("Language") & " The Advanced Search Criteria is invalid. Please using SQL Where clause syntax.") & " " & Chr(34) & ", vbInformation, """ & Session("MsgBoxTitle") & """" & "</script>"
                Exit Sub
            End If
        End If

        Dim Where As String
        If IsNothing(Session("AssetSearchTabCriteria")) = False AndAlso Trim(Session("AssetSearchTabCriteria")) <> "" Then
            Where = Session("AssetSearchTabCriteria")
        Else
            Where = "1=2"
        End If

        Dim OrderBy As String
        If IsNothing(Session("AssetSearchOrder")) = False Then
            OrderBy = Session("AssetSearchOrder")
            Session.Remove("AssetSearchOrder")
            Session.Add("AssetSearchOrder", "Asset ASC")
        Else
            OrderBy = "Asset ASC"
        End If
        If IsNothing(Session("AssetSearchSortOrder")) = True Then
            Session.Add("AssetSearchSortOrder", "Asc")
        End If
        If IsNothing(Session("AssetSearchSortColumn")) = True Then
            Session.Add("AssetSearchSortColumn", "Asset")
        End If
        If IsNothing(Session("AssetSearchSortColumnNumber")) = True Then
            Session.Add("AssetSearchSortColumnNumber", 0)
        End If

        Dim myData As DataSet = New DataSet
        myBizObject = CreateObject("BizClass.NET")
        myData = myBizObject.EAGet("Asset", "*", Where & " And AssetID > 0", 9999, Session("AssetSearchSortColumn") & " " & Session("AssetSearchSortOrder"), Session("LoginType"), Session("LoginID"), Session.SessionID)
        Dim MyRowCount As Object = myData.Tables(0).Rows.Count
        DataGrid1.Columns.Clear()

        Dim TitleColumn1 As Web.UI.WebControls.ButtonColumn
        TitleColumn1 = New System.Web.UI.WebControls.ButtonColumn
        TitleColumn1.HeaderText = Application.Item(Session("Language") & " Asset")
        TitleColumn1.DataTextField = "Asset"
        TitleColumn1.SortExpression = "Asset"
        TitleColumn1.CommandName = "AssetID_Click"
        TitleColumn1.ItemStyle.ForeColor = System.Drawing.Color.Blue
        DataGrid1.Columns.Add(TitleColumn1)

        Dim NameColumn As Web.UI.WebControls.BoundColumn
        NameColumn = New System.Web.UI.WebControls.BoundColumn
        NameColumn.HeaderText = Application.Item(Session("Language") & " Asset Name")
        NameColumn.DataField = "AssetName"
        NameColumn.SortExpression = "AssetName"
        DataGrid1.Columns.Add(NameColumn)

        Dim Column6 As Web.UI.WebControls.BoundColumn
        Column6 = New System.Web.UI.WebControls.BoundColumn
        Column6.HeaderText = Application.Item(Session("Language") & " Assigned To")
        Column6.DataField = "Owner"
        Column6.SortExpression = "Owner"
        DataGrid1.Columns.Add(Column6)

        Dim Column10 As Web.UI.WebControls.BoundColumn
        Column10 = New System.Web.UI.WebControls.BoundColumn
        Column10.HeaderText = Application.Item(Session("Language") & " Location")
        Column10.DataField = "Location"
        Column10.SortExpression = "Location"
        DataGrid1.Columns.Add(Column10)

        Dim Column8 As Web.UI.WebControls.BoundColumn
        Column8 = New System.Web.UI.WebControls.BoundColumn
        Column8.HeaderText = Application.Item(Session("Language") & " Status")
        Column8.DataField = "Status"
        Column8.SortExpression = "Status"
        DataGrid1.Columns.Add(Column8)

        Dim Column9 As Web.UI.WebControls.BoundColumn
        Column9 = New System.Web.UI.WebControls.BoundColumn
        Column9.HeaderText = Application.Item(Session("Language") & " Serial Number")
        Column9.DataField = "SerialNumber"
        Column9.SortExpression = "SerialNumber"
        DataGrid1.Columns.Add(Column9)

        'Maintain datagrid page
        If IsNothing(Session("AssetSearchDatagridPage")) = False Then
            DataGrid1.CurrentPageIndex = Session("AssetSearchDatagridPage")
        End If

        If MyRowCount < 20 Then
            DataGrid1.CurrentPageIndex = 0
        End If

        DataGrid1.DataSource = myData.Tables(0)
        DataGrid1.DataBind()

        If DataGrid1.Items.Count = 0 Then
            PageLabel1.Visible = False

            DataGrid1.Visible = False
            NumFoundLabel.Visible = True
            NumFoundLabel.ForeColor = System.Drawing.Color.White
            If Where = "1=2" Then
                NumFoundLabel.Text = ""
            Else
                NumFoundLabel.Text = Application.Item(Session("Language") & " No Search Results")
                NumFoundLabel.ForeColor = System.Drawing.Color.White
            End If
        Else
            PageLabel1.Text = Application.Item(Session("Language") & " Viewing Page") & " " & DataGrid1.CurrentPageIndex + 1 & " " & Application.Item(Session("Language") & " Of") & " " & DataGrid1.PageCount
            PageLabel1.Visible = True
            PageLabel1.ForeColor = System.Drawing.Color.White
            DataGrid1.Visible = True
            NumFoundLabel.Visible = True

            Dim FirstRecord As Integer = ((DataGrid1.CurrentPageIndex + 1) * 20) - 19
            Dim LastRecord As Integer = ((FirstRecord) + (DataGrid1.Items.Count)) - 1

            NumFoundLabel.Text = Application.Item(Session("Language") & " Displaying") & " " & FirstRecord & "-" & LastRecord & " " & Application.Item(Session("Language") & " Of") & " " & MyRowCount
            NumFoundLabel.ForeColor = System.Drawing.Color.White
        End If

        myData.Dispose()
        myBizObject = Nothing

        DataGrid1.Columns(Session("AssetSearchSortColumnNumber")).HeaderStyle.BackColor = System.Drawing.Color.Gainsboro
        DataGrid1.Columns(Session("AssetSearchSortColumnNumber")).ItemStyle.BackColor = System.Drawing.Color.Gainsboro

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Public Sub GoneOut()
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        'This event is run when a user clicks something that causes the Search form to unload other than clicking on another tab.
        'This saves all user settings
        Session.Remove("GoneOut")
        Session.Add("GoneOut", "True")
        Session.Remove("AssetId")
        Session.Remove("Priority")

        Session.Add("Priority", Priority.SelectedItem.Value)
        Session.Remove("AssignedTo")
        Session.Remove("Company")
        Session.Remove("Contact")
        Session.Remove("AssignToGroup")
        Session.Remove("Status")
        Session.Add("Status", StatusDropDownList.SelectedItem.Value)
        Session.Remove("Sdate")
        Session.Add("Sdate", SDate.Text)
        Session.Remove("Edate")
        Session.Add("Edate", EDate.Text)
        Session.Remove("Advanced")
        Session.Add("Advanced", AdvancedSearchCriteria.Text)

        Session.Remove("SortBy")
        Session.Add("SortBy", SortBy.SelectedIndex)
        Session.Remove("SortOrder")
        Session.Add("SortOrder", SortOrder.SelectedIndex)
        Session.Remove("SaveSrch")
        Session.Add("SaveSrch", SaveSrchCheckBox.Checked)
        Session.Remove("PageNum")
        Session.Add("PageNum", DataGrid1.CurrentPageIndex)

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        ClearDirtyData()
        Session.Abandon()
        Response.Redirect("Login.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Public Function StillLoggedIn() As Boolean
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        Dim LoginID As String = Replace((Session("LoginID")), "'", "''")
        Dim myBizObject = CreateObject("EasyAccess.biz")
        Dim myRecordset As ADODB.Recordset
        myRecordset = myBizObject.EAGet("Agents", "Status", "AgentID ='" & LoginID & "'", 1, "AgentID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
        If myRecordset.EOF = True Then
            StillLoggedIn = False
            myRecordset.Close()
            myBizObject = Nothing

            myBizObject = CreateObject("EasyAccess.biz")
            myRecordset = myBizObject.EAGet("LDAPLogin", "Status", "LDAPLoginID ='" & LoginID & "'", 1, "LDAPLoginID Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            If myRecordset.EOF = True Then
                StillLoggedIn = False
            Else
                If myRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        Else
            myRecordset.MoveFirst()
            If IsDBNull(myRecordset.Fields("Status").Value) Then
                StillLoggedIn = False
            Else
                If myRecordset.Fields("Status").Value = "Logged Out" Then
                    StillLoggedIn = False
                Else
                    StillLoggedIn = True
                End If
            End If
        End If
        myRecordset.Close()
        myBizObject = Nothing

ExitPoint:
        Exit Function
ErrorHandler:
    End Function
    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub ChangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeSettings.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub LinkButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Session.Remove("OpenAssetRedirect")
        Session.Add("OpenAssetRedirect", "True")
        Response.Redirect("Search.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveDirtyData()
        Session.Remove("Priority1Redirect")
        Session.Add("Priority1Redirect", "True")
        Response.Redirect("Search.aspx")
    End Sub

    Private Sub StartNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartNewAsset.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        Response.Redirect("Asset.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub SiteFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteFeedback.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("Feedback.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub FrequentlyAsked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrequentlyAsked.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("FrequentlyAsked.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("AssetComponents.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            'On Error GoTo <LineNumber> tells the computer what to do if an error occurs.  The Line Number is where the computer will be told to go.
            On Error GoTo ErrorHandler
        End If

        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))

ExitPoint:
        Exit Sub
ErrorHandler:
    End Sub

End Class
