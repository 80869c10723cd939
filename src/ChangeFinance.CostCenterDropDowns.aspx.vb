Partial Public Class ChangeFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Gets the current time from the EasyAccess.biz component instead of the web server's clock.
    ''' If the error trap is on and the call fails, control drops through the label without reaching
    ''' Return, so the caller gets the default Date value.
    ''' </summary>
    Function GetServerTime() As Date

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If
        Dim MyBiz As Object
        MyBiz = CreateObject("EasyAccess.biz")

        Dim mydate As Date = MyBiz.GetServerTime
        MyBiz = Nothing
        Return mydate


Err_Renamed:

    End Function

    ''' <summary>
    ''' This is the first step of a two-step delete, and it only arms the confirmation. DBID holds
    ''' the FinanceID of the record loaded in the form. If DBID is empty, a VBScript message box is
    ''' written into ErrorMessage and nothing else changes. Otherwise Delete becomes a disabled "Are
    ''' you sure?" prompt and Yes and No are enabled, so Yes_Click or No_Click then finishes or
    ''' cancels the delete.
    ''' </summary>
    Private Sub RemoveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFinance.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ' The message comes from Application state, keyed by the session language followed by
            ' the English text. For example, Language "English" looks up "English Please select a
            ' Finance to delete.".
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox  "" " & Application.Item(Session("Language") & " Please select a Finance to delete.") & " "", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        RemoveFinance.Text = Application.Item(Session("Language") & " Are you sure?")
        RemoveFinance.Enabled = False
        Yes.Enabled = True
        No.Enabled = True

Err_Renamed:


    End Sub

    ''' <summary>
    ''' This is the second step of the delete, reached through the Yes button that
    ''' RemoveFinance_Click enabled. It deletes the Finance row for DBID through EADelete, which
    ''' also receives the login type, login ID and session ID. It then refreshes the page and puts
    ''' the buttons back to the state No_Click also restores.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim mywhere As String
        Dim success As String
        Dim myaccess As New ADODB.Recordset
        Dim MyBiz As Object

        ' Val makes the filter numeric whatever DBID holds. For example, "12abc" becomes 12 and
        ' "abc" becomes 0.
        mywhere = "FinanceID = " & Val(DBID.Text)
        MyBiz = CreateObject("EasyAccess.biz")

        success = MyBiz.EADelete("Finance", mywhere, Session("LoginType"), Session("LoginID"), Session.SessionID)
        MyBiz = Nothing

        ' Clear_Info and BindData run after the delete so neither the form nor the grid shows the
        ' removed row. Save goes back to "Save" because no record is loaded any more.
        Clear_Info()
        BindData()
        SaveFinance.Text = Application.Item(Session("Language") & " Save")

        ' Page_Load reads this key as a row position in the grid, and positions shift after a
        ' delete, so the key is dropped.
        Session.Remove("HighlightedChangeFinanceID")

        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
Err_Renamed:

    End Sub

    ''' <summary>
    ''' Cancels the pending delete by undoing what RemoveFinance_Click changed on the buttons.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

Err_Renamed:

    End Sub

    ''' <summary>
    ''' The navigation handlers that follow share one pattern. SaveDirtyData must run before
    ''' Response.Redirect, because the redirect ends the request and nothing after it executes.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        ' The target is whatever path the session holds under ConsolePage.
        Response.Redirect(CStr(Session("ConsolePage")))


Err_Renamed:

    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("ChangeAudit.aspx")

Err_Renamed:

    End Sub

    ''' <summary>
    ''' Starts a new change. Unlike the navigation handlers, it calls ClearDirtyData instead of
    ''' SaveDirtyData. It also drops the record lock and highlight keys and sets StartNewChange and
    ''' CreateNewChange to "True" before going to Change.aspx.
    ''' </summary>
    Private Sub CreatetNewChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatetNewChange.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        ClearDirtyData()
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Remove("RecordlockChangeID")
        Session.Remove("ChangeHighlightedComponentID")
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")

        ' Before the redirect, the grid is unbound and hidden, its labels are emptied, and the
        ' related-item links are disabled.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""

        Session.Remove("CreateNewChange")
        Session.Add("CreateNewChange", "True")
        ImpactedAreas.Enabled = False
        Worklogs.Enabled = False
        Finance.Enabled = False
        Task.Enabled = False
        Approvals.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("RecordLockChangeIDTryAndGetLock")
        Session.Remove("RecordlockChangeID")
        Session.Remove("ChangeHighlightedComponentID")

        Response.Redirect("Change.aspx")

Err_Renamed:


    End Sub
    ''' <summary>
    ''' Keeps the code and name lists in step. Picking a code looks up its CostCenterName for the
    ''' Change module and writes it over the first CostCenterName item, which Page_Load added as the
    ''' blank entry. That item is then selected, so no new item is added. If several names match,
    ''' the last non-null one read is the one left.
    ''' </summary>
    Private Sub CostCenterCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCenterCode.SelectedIndexChanged


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim count As Object
        Dim myaccess As New ADODB.Recordset
        Dim mysql As String
        count = 0
        mysql = CostCenterCode.SelectedItem.Text
        ' A blank selection skips the lookup and leaves CostCenterName unchanged.
        If Not IsNothing(CostCenterCode.SelectedItem) And Trim(mysql) <> "" Then
            Dim MyBiz As Object
            count = 0
            MyBiz = CreateObject("EasyAccess.biz")
            ' Single quotes are doubled before the value goes into the SQL literal. For example,
            ' O'Neil becomes O''Neil.
            myaccess = MyBiz.EASelect("Select Distinct CostCenterName  FROM CostCenter where EAModule='Change' and CostCenterCode='" & Replace(mysql, "'", "''") & "'", Session("LoginType"), Session("LoginID"), CStr(Session.SessionID))
            If myaccess.EOF = False Then
                myaccess.MoveFirst()
                Do While myaccess.EOF = False

                    If IsDBNull(myaccess.Fields("CostCenterName").Value) = False Then

                        CostCenterName.Items.Item(0).Text = myaccess.Fields("CostCenterName").Value
                        CostCenterName.Items.Item(0).Value = myaccess.Fields("CostCenterName").Value
                        CostCenterName.SelectedIndex = 0
                    End If

                    myaccess.MoveNext()

                Loop

            End If
            myaccess.Close()
            MyBiz = Nothing
        End If


Err_Renamed:
        ' If an error jumped here while the recordset was still open, it is closed. On the normal
        ' path it was already closed above, so this line does nothing.
        If Not myaccess Is Nothing AndAlso myaccess.State <> ADODB.ObjectStateEnum.adStateClosed Then myaccess.Close()

    End Sub

    ''' <summary>
    ''' Does the reverse of CostCenterCode_SelectedIndexChanged. The chosen name is mapped back to
    ''' its codes, sorted ascending, and each non-null code overwrites the first CostCenterCode item
    ''' in turn. When one name has several codes, the highest code ends up selected.
    ''' </summary>
    Private Sub CostCenterName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCenterName.SelectedIndexChanged


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim count As Object
        Dim myaccess As New ADODB.Recordset
        Dim mysql As String
        count = 0
        mysql = CostCenterName.SelectedItem.Text
        If Not IsNothing(CostCenterName.SelectedItem) And Trim(mysql) <> "" Then
            Dim MyBiz As Object
            count = 0
            MyBiz = CreateObject("EasyAccess.biz")
            myaccess = MyBiz.EAGet("CostCenter", "CostCenterCode", "CostCenterName = '" + Replace(mysql, "'", "''") + "'", 9999, "CostCenterCode Asc", Session("LoginType"), Session("LoginID"), CStr(Session.SessionID))
            If myaccess.EOF = False Then
                myaccess.MoveFirst()
                Do While myaccess.EOF = False

                    If IsDBNull(myaccess.Fields("CostCenterCode").Value) = False Then

                        CostCenterCode.Items.Item(0).Text = myaccess.Fields("CostCenterCode").Value
                        CostCenterCode.Items.Item(0).Value = myaccess.Fields("CostCenterCode").Value
                        CostCenterCode.SelectedIndex = 0
                    End If

                    myaccess.MoveNext()

                Loop

            End If
            myaccess.Close()
            MyBiz = Nothing
        End If


Err_Renamed:

    End Sub

    ''' <summary>
    ''' Narrows CostType to the types recorded for the chosen category. The list is rebuilt from an
    ''' empty state with a blank first entry. A blank category skips the rebuild, so the narrowed
    ''' list stays as it was. Page_Load refills CostType only when it has no items, so the narrowed
    ''' list carries over to later postbacks.
    ''' </summary>
    Private Sub CostCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCategory.SelectedIndexChanged


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim count As Object
        Dim myaccess As New ADODB.Recordset
        Dim mysql As String
        count = 0
        mysql = CostCategory.SelectedItem.Text
        If Not IsNothing(CostCategory.SelectedItem) And Trim(mysql) <> "" Then
            Dim MyBiz As Object
            count = 0
            MyBiz = CreateObject("EasyAccess.biz")
            myaccess = MyBiz.EAGet("CostCategorization", "Type", "Category = '" + Replace(mysql, "'", "''") + "'", 9999, "Type  Asc", Session("LoginType"), Session("LoginID"), CStr(Session.SessionID))
            CostType.Items.Clear()
            CostType.Items.Add("")
            If myaccess.EOF = False Then
                myaccess.MoveFirst()
                Do While myaccess.EOF = False

                    If IsDBNull(myaccess.Fields("Type").Value) = False Then

                        CostType.Items.Add(New System.Web.UI.WebControls.ListItem(myaccess.Fields("Type").Value, myaccess.Fields("Type").Value))
                        count = count + 1
                    End If

                    myaccess.MoveNext()

                Loop

            End If
            ' The blank entry is selected, so the user must pick a type again after each category
            ' change, even when the old type is still listed.
            CostType.SelectedIndex = 0
            myaccess.Close()
            MyBiz = Nothing
        End If


Err_Renamed:

    End Sub

    ''' <summary>
    ''' Goes to the main change page by the same save-then-redirect pattern.
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("Change.aspx")
Err_Renamed:
    End Sub

    Private Sub ImpactedAreas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpactedAreas.Click
        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("ChangeImpactedAreas.aspx")


Err_Renamed:

    End Sub

    Private Sub Task_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Task.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("ChangeTasks.aspx")


Err_Renamed:

    End Sub

    Private Sub Approvals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Approvals.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("ChangeApprovals.aspx")


Err_Renamed:

    End Sub

    Private Sub Worklogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklogs.Click


        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("ChangeWorklog.aspx")


Err_Renamed:

    End Sub

    Private Sub ChangeConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeConsole.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If
        SaveDirtyData()
        Response.Redirect("ChangeConsole.aspx")


Err_Renamed:

    End Sub

    ''' <summary>
    ''' A lighter form of CreatetNewChange_Click. It sets only StartNewChange and leaves the lock
    ''' keys, CreateNewChange, the grid and the links as they are.
    ''' </summary>
    Private Sub CreatetNewChangeRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatetNewChangeRequest.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        ClearDirtyData()
        Session.Remove("StartNewChange")
        Session.Add("StartNewChange", "True")
        Response.Redirect("Change.aspx")

Err_Renamed:

    End Sub

    ''' <summary>
    ''' Sets the StartNewTask flag before going to Task.aspx, after discarding dirty data.
    ''' </summary>
    Private Sub CreateNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewTask.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        ClearDirtyData()
        Session.Remove("StartNewTask")
        Session.Add("StartNewTask", "True")
        Response.Redirect("Task.aspx")

Err_Renamed:

    End Sub

    ''' <summary>
    ''' LinkButton3 and HelpLink redirect without calling SaveDirtyData and without setting an error
    ''' trap.
    ''' </summary>
    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub
    'REM -------------------------------------------------------
    'REM User clicked on the Attributes menu so save data and redirect to attributes page.
    'REM -------------------------------------------------------
    Protected Sub Attributes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Attributes.Click

        If Session("Tracing") = "False" Then
            On Error GoTo Err_Renamed
        End If

        SaveDirtyData()
        Response.Redirect("ChangeAttributes.aspx")

Err_Renamed:


    End Sub

End Class
