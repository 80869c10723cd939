' Runs the problem-finance page: a two-step delete of the selected finance record, linked
' cost-center code and name drop-downs, a cost-category filter for cost types, grid paging and
' navigation to related pages. Reads and the delete go through a COM object made with
' CreateObject, which is passed a query or criteria string plus the session's login type, login ID
' and session ID. Handlers share state through Session, such as the language prefix for
' Application-held labels, the highlighted finance ID and the grid page. Most navigation handlers
' call SaveDirtyData before Response.Redirect, because the redirect ends the request and later
' lines never run.
Imports ADODB



Partial Public Class ProblemFinance
    Inherits System.Web.UI.Page

	''' <summary>
	''' Asks the COM object for the server's time and returns it; if any call fails while tracing is
	''' off, the function returns DateTime's default value.
	''' </summary>
	Function GetServerTime() As DateTime
		' With tracing off, any runtime error jumps to the label and the routine ends quietly;
		' with tracing on, the error propagates to ASP.NET.
		If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
		Dim EAObj 
	
		EAObj = CreateObject("EasyAccess.biz")
		GetServerTime = EAObj.GetServerTime()
		EAObj = Nothing
	
	Exit function
		Err_Renamed: 
	
	End function
	

    ''' <summary>
    ''' First step of the delete: it never deletes anything, it only switches the page into a
    ''' confirm state that Yes_Click or No_Click leaves.
    ''' </summary>
    Private Sub RemoveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFinance.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' An empty DBID means no finance row is selected, so a VBScript MsgBox script is written
        ' into the ErrorMessage label to run in the browser.
        If IsNothing(DBID.Text) = True Or DBID.Text = "" Then
            ' Labels are looked up in Application under the session language plus a space plus the
            ' English text, e.g. language "EN" gives key "EN Please select a Finance to delete.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Finance to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        Else
            RemoveFinance.Text = Application(Session("Language") & " Are you sure?")
            ' Disabling this button and enabling Yes/No makes the confirm choice the only path
            ' forward until one of them is clicked.
            RemoveFinance.Enabled = False
            Yes.Enabled = True
            No.Enabled = True
        End If
        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Second step of the delete, reached only after RemoveFinance enabled this button.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ' A missing LoggedIn value means the session expired, so the user is sent to the login
        ' page and the rest of the handler does not run.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim Criteria As String
        Dim ReturnValue As String
        Dim rs As New Recordset
        ' Only a numeric DBID builds criteria, so "42" gives "FinanceID = 42"; anything else
        ' leaves the page unchanged.
        If Not IsNumeric(DBID.Text) Then Exit Sub
        Criteria = "FinanceID = " & DBID.Text
        Dim EAObj 
        EAObj = CreateObject("EasyAccess.biz")
        ReturnValue = EAObj.EADelete("Finance", Criteria, Session("LoginType"), Session("LoginID"),Session.SessionID)
        EAObj = Nothing
        ' Clearing the form before BindData refreshes the grid without the deleted row and leaves
        ' no stale values in the fields.
        Clear_Info()
        BindData()
        SaveFinance.Text = Application(Session("Language") & " Save")
        ' The deleted row's ID is dropped so the grid does not try to highlight it.
        Session.Remove("HighlightedProblemFinanceID")
        ' Restores the Delete button and disables Yes/No, the same end state No_Click produces.
        RemoveFinance.Text = Application(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Cancels the confirm step by restoring the buttons; no data is touched.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        RemoveFinance.Text = Application(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Saves pending edits, then leaves for the console page whose URL is kept in Session.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        
        Exit Sub
Err_Renamed:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        SaveDirtyData()

        Response.Redirect("ProblemAudit.aspx")
        
        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Leaves the current problem: drops record-lock and highlight keys, sets StartNewProblem and
    ''' CreateNewProblem to "True", and empties the grid and disables the related-page buttons
    ''' before redirecting to Problem.aspx. ClearDirtyData is used, not SaveDirtyData.
    ''' </summary>
    Private Sub CreatetNewProblem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatetNewProblem.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        ClearDirtyData()
        Session.Remove("RecordLockProblemIDTryAndGetLock")
        Session.Remove("RecordlockProblemID")
        Session.Remove("ProblemHighlightedComponentID")
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")

        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        Session.Remove("CreateNewProblem")
        Session.Add("CreateNewProblem", "True")

        ImpactedAreas.Enabled = False
        Worklogs.Enabled = False
        Finance.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockProblemIDTryAndGetLock")
        Session.Remove("RecordlockProblemID")
        Session.Remove("ProblemHighlightedComponentID")

        Response.Redirect("Problem.aspx")

        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Fills the cost-center name from the chosen code; CostCenterName_SelectedIndexChanged does
    ''' the reverse.
    ''' </summary>
    Private Sub CostCenterCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCenterCode.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim EAObj
        Dim rs As New Recordset
        Dim TotalRecords
        Dim CostCenterCodeOption As String
        TotalRecords = 0

        CostCenterCodeOption = CostCenterCode.SelectedItem.Text
        If IsNothing(CostCenterCode.SelectedItem) = False And Trim(CostCenterCodeOption) <> "" Then
            TotalRecords = 0
            EAObj = CreateObject("EasyAccess.biz")
            ' Doubling apostrophes keeps the code inside the SQL literal, e.g. O'Neil becomes
            ' O''Neil.
            rs = EAObj.EASelect("Select Distinct CostCenterName  FROM CostCenter where EAModule='Problem' and CostCenterCode='" & Replace(CostCenterCodeOption, "'", "''") & "'", Session("LoginType"), Session("LoginID"),Session.SessionID)


            If rs.EOF <> True Then
                rs.MoveFirst()
                Do While rs.EOF <> True
                    If IsDBNull(rs.Fields("CostCenterName").Value) <> True Then
                        ' Each non-null row overwrites item 0, so with rows "A" then "B" the
                        ' list's first item ends as "B" and is selected.
                        CostCenterName.Items(0).Text = rs.Fields("CostCenterName").Value
                        CostCenterName.Items(0).Value = rs.Fields("CostCenterName").Value
                        CostCenterName.SelectedIndex = 0
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            EAObj = Nothing
        End If

        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Mirror of the code handler: looks up codes for the chosen name and writes them into the code
    ''' list's first item.
    ''' </summary>
    Private Sub CostCenterName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCenterName.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim EAObj
        Dim rs As New Recordset
        Dim TotalRecords
        Dim CostCenterNameOption As String
        TotalRecords = 0

        CostCenterNameOption = CostCenterName.SelectedItem.Text
        If IsNothing(CostCenterName.SelectedItem) = False And Trim(CostCenterNameOption) <> "" Then
            TotalRecords = 0
            EAObj = CreateObject("EasyAccess.biz")
            rs = EAObj.EAGet("CostCenter", "CostCenterCode", "CostCenterName = '" & Replace(CostCenterNameOption, "'", "''") & "'", 9999, "CostCenterCode Asc", Session("LoginType"), Session("LoginID"),Session.SessionID)

            If rs.EOF <> True Then
                rs.MoveFirst()
                Do While rs.EOF <> True
                    If IsDBNull(rs.Fields("CostCenterCode").Value) <> True Then
                        ' Rows come sorted by CostCenterCode ascending, so the last non-null code
                        ' in that order is the one left in item 0.
                        CostCenterCode.Items(0).Text = rs.Fields("CostCenterCode").Value
                        CostCenterCode.Items(0).Value = rs.Fields("CostCenterCode").Value
                        CostCenterCode.SelectedIndex = 0
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            EAObj = Nothing
        End If

        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Rebuilds the cost-type list from the types recorded for the chosen category.
    ''' </summary>
    Private Sub CostCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCategory.SelectedIndexChanged
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim EAObj
        Dim rs As New Recordset
        Dim TotalRecords
        Dim CostCategoryOption As String
        TotalRecords = 0

        CostCategoryOption = CostCategory.SelectedItem.Text
        If IsNothing(CostCategory.SelectedItem) = False And Trim(CostCategoryOption) <> "" Then
            TotalRecords = 0
            EAObj = CreateObject("EasyAccess.biz")
            rs = EAObj.EAGet("CostCategorization", "Type", "Category = '" & Replace(CostCategoryOption, "'", "''") & "'", 9999, "Type  Asc", Session("LoginType"), Session("LoginID"),Session.SessionID)
            CostType.Items.Clear()
            ' The blank first item gives the rebuilt list a no-choice entry at index 0.
            CostType.Items.Add("")

            If rs.EOF <> True Then
                rs.MoveFirst()
                Do While rs.EOF <> True
                    If IsDBNull(rs.Fields("Type").Value) <> True Then
                        ' CostType is cleared above, so it holds only the types of the selected category.
                        CostType.Items.Add(New ListItem(rs.Fields("Type").Value, rs.Fields("Type").Value))
                        TotalRecords = TotalRecords + 1
                    End If
                    rs.MoveNext()
                Loop
            End If
            ' Index 0 is the blank item, so the user must pick a type again after each category
            ' change.
            CostType.SelectedIndex = 0
            rs.Close()
            EAObj = Nothing
        End If
        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Like the other navigation buttons, saves pending edits before the redirect ends the request.
    ''' </summary>
    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("ProblemImpactedAreas.aspx")
        

        Exit Sub
Err_Renamed:
    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed

        SaveDirtyData()

        Response.Redirect("ProblemWorklog.aspx")
        

        Exit Sub
Err_Renamed:
    End Sub
    ''' <summary>
    ''' Saves pending edits, then opens IncidentConsole.aspx.
    ''' </summary>
    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        SaveDirtyData()


        Response.Redirect("IncidentConsole.aspx")


        Exit Sub
Err_Renamed:
    End Sub

    Private Sub Resolution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        SaveDirtyData()

        Response.Redirect("ProblemResolution.aspx")
       
        Exit Sub
Err_Renamed:
    End Sub

   
    Private Sub ProblemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProblemButton.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        SaveDirtyData()
        Response.Redirect("Problem.aspx")
        
        Exit Sub
Err_Renamed:
    End Sub


    ''' <summary>
    ''' Unlike CreatetNewProblem_Click, sets only StartNewProblem and keeps lock keys and unsaved
    ''' edits as they are.
    ''' </summary>
    Private Sub CreateNewProblemRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewProblemRequest.Click
        If Session("Tracing") = "False" Then On Error GoTo Err_Renamed
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")


        Response.Redirect("Problem.aspx")
        

        Exit Sub
Err_Renamed:
    End Sub

    ''' <summary>
    ''' Redirects without saving edits or checking the session.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    ''' <summary>
    ''' The new page index is stored in Session so it outlasts this request, and the highlighted ID
    ''' is dropped before BindData redraws that page.
    ''' </summary>
    Private Sub DataGrid1_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        Session.Remove("ProblemFinanceDatagridPage")
        Session.Add("ProblemFinanceDatagridPage", DataGrid1.CurrentPageIndex)
        Session.Remove("HighlightedProblemFinanceID")
        BindData()
    End Sub

End Class
