' Runs the software finance page: deleting a finance record, moving to related pages, and keeping
' the cost center and cost category lists in step with each other. Every data call goes through a
' late-bound object created from "EasyAccess.biz" and passes the session's LoginType, LoginID and
' SessionID. Handlers share state only through Session: Tracing decides whether errors are
' swallowed, LoggedIn guards the lookups and the delete, and Language prefixes the Application
' keys that hold translated text. Deleting takes two clicks: RemoveFinance_Click enables Yes and
' No, then Yes_Click deletes the row named by DBID and calls Clear_Info and BindData.
Imports System.Web.UI.WebControls

Partial Public Class SoftwareFinance
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the time reported by the EasyAccess object. When Tracing is "False", a failure jumps
    ''' to ErrorHandler and the function returns the default DateTime value.
    ''' </summary>
    Public Function GetServerTime() As DateTime

        ' A missing Tracing value compares as an empty string, not "False", so no handler is set
        ' and errors propagate.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        Dim objEasyAccess
        objEasyAccess = CreateObject("EasyAccess.biz")
        GetServerTime = objEasyAccess.GetServerTime
        objEasyAccess = Nothing

        Exit Function
ErrorHandler:
    End Function


    Private Sub RemoveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFinance.Click
        ' An empty DBID means no finance row is selected. The label then receives a client-side
        ' VBScript MsgBox whose text and title come from the Application and Session.
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application.Item(Session("Language") & " Please select a Finance to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If

        ' Single quotes in the login ID are doubled before it is passed on.
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")

        ' This is the first confirmation step: the button becomes an "Are you sure?" prompt and is
        ' disabled, so only Yes or No can continue.
        RemoveFinance.Text = Application.Item(Session("Language") & " Are you sure?")
        RemoveFinance.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        ' The permission check runs again here, because Yes can be posted without going through
        ' RemoveFinance_Click in the same request.
        CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")

        Dim rst As New ADODB.Recordset
        Dim Criteria As String
        Dim objEasyAccess
        Dim Success As String


        ' Val keeps only the leading number, so "42abc" gives "FinanceID = 42" and "abc" gives
        ' "FinanceID = 0". No quote characters can reach the criteria.
        Criteria = "FinanceID = " & Val(DBID.Text)

        objEasyAccess = CreateObject("EasyAccess.biz")
        Success = objEasyAccess.EADelete("Finance", Criteria, Session("LoginType"), Session("LoginID"), Session.SessionID)

        objEasyAccess = Nothing

        ' The form is cleared and the grid rebound, so the deleted row disappears from the
        ' display.
        Clear_Info()

        BindData()

        SaveFinance.Text = Application.Item(Session("Language") & " Save")

        ' The stored highlight referred to the row just deleted, so it is dropped before the
        ' buttons go back to the state they had before RemoveFinance_Click.
        Session.Remove("HighlightedSoftwareFinanceID")
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Cancels the confirmation by undoing the button changes made in RemoveFinance_Click; no data
    ''' is touched.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        RemoveFinance.Text = Application.Item(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Pending edits are passed to SaveDirtyData before the page is left.
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAudit.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub CreatetNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatetNewSoftware.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If

        ' ClearDirtyData is called instead of SaveDirtyData, so unsaved edits on this page are
        ' dropped when a new software record is started.
        ClearDirtyData()
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewSoftware")
        ' Each flag is removed and then added, so it ends up holding "True" whether or not it
        ' already existed.
        Session.Add("StartNewSoftware", "True")
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False

        NumFoundLabel.Text = ""
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")
        ' The related-page buttons are disabled because a new software record has nothing to link
        ' to yet.
        Components.Enabled = False
        Attributes.Enabled = False
        Finance.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False

        Session.Remove("SoftwareHighlightedComponentID")
        Response.Redirect("Software.aspx")

        Exit Sub
ErrorHandler:
    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        ' These Session removals run before the error handler is set, so a failure here propagates
        ' even when Tracing is "False".
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Component.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub CostCenterCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CostCenterCode.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset
        Dim i As Object = 0

        Dim ElementText As String = CostCenterCode.SelectedItem.Text


        ' A blank or whitespace-only selection skips the lookup and leaves CostCenterName
        ' unchanged.
        If Not IsNothing(CostCenterCode.SelectedItem) And Not (Trim(ElementText) = "") Then
            i = 0
            Dim objEasyAccess = CreateObject("EasyAccess.biz")
            ' Returns the distinct names stored for the chosen code within the Software module,
            ' with quotes in the code doubled.
            rst = objEasyAccess.EASelect("Select Distinct CostCenterName  FROM CostCenter where EAModule='Software' and CostCenterCode='" & Replace(ElementText, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)

            If (Not rst.EOF()) Then
                rst.MoveFirst()
                While (Not rst.EOF())


                    ' Each non-null row overwrites the text and value of item 0 rather than adding
                    ' an item, so after the loop item 0 holds the last name read. This needs
                    ' CostCenterName to contain at least one item.
                    If Not IsDBNull((rst.Fields("CostCenterName").Value)) Then
                        CostCenterName.Items.Item(0).Text() = CType(rst.Fields("CostCenterName").Value, String)
                        CostCenterName.Items.Item(0).Value() = CType(rst.Fields("CostCenterName").Value, String)
                        CostCenterName.SelectedIndex() = 0
                    End If
                    rst.MoveNext()
                End While
            End If
            rst.Close()

            objEasyAccess = Nothing

        End If


        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub CostCenterName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CostCenterName.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset
        Dim i As Object = 0
        Dim ElementText As String = CostCenterName.SelectedItem.Text


        ' Mirror of the code-to-name lookup: a chosen name fills item 0 of CostCenterCode.
        If Not IsNothing(CostCenterName.SelectedItem) And Not (Trim(ElementText) = "") Then
            i = 0
            Dim objEasyAccess = CreateObject("EasyAccess.biz")
            ' EAGet is given the table, the column, the filter, a limit of 9999 rows and an
            ' ascending sort. Because each row overwrites item 0, the highest code wins: codes
            ' "A1" and "B2" leave item 0 as "B2".
            rst = objEasyAccess.EAGet("CostCenter", "CostCenterCode", "CostCenterName = '" + Replace(ElementText, "'", "''") & "'", 9999, "CostCenterCode Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            If (Not rst.EOF()) Then
                rst.MoveFirst()
                While (Not rst.EOF())
                    If Not IsDBNull((rst.Fields("CostCenterCode").Value)) Then
                        CostCenterCode.Items.Item(0).Text() = CType(rst.Fields("CostCenterCode").Value, String)
                        CostCenterCode.Items.Item(0).Value() = CType(rst.Fields("CostCenterCode").Value, String)
                        CostCenterCode.SelectedIndex() = 0
                    End If

                    rst.MoveNext()

                End While
            End If
            rst.Close()

            objEasyAccess = Nothing

        End If


        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub CostCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CostCategory.SelectedIndexChanged
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rst As New ADODB.Recordset
        Dim NumFound As Object = 0
        Dim ElementText As String = CostCategory.SelectedItem.Text

        If Not IsNothing(CostCategory.SelectedItem) And Not (Trim(ElementText) = "") Then
            NumFound = 0
            Dim objEasyAccess = CreateObject("EasyAccess.biz")
            ' Fetches every cost type listed under the chosen category, in ascending order.
            rst = objEasyAccess.EAGet("CostCategorization", "Type", "Category = '" + Replace(ElementText, "'", "''") & "'", 9999, "Type  Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)


            If (Not rst.EOF()) Then
                rst.MoveFirst()
                While (Not rst.EOF())
                    If Not IsDBNull((rst.Fields("Type").Value)) Then
                        ' Types are appended without clearing CostType first, so choosing another
                        ' category adds its types after the ones already listed.
                        CostType.Items.Add(New ListItem((rst.Fields("Type").Value), (rst.Fields("Type").Value)))
                        NumFound = NumFound & 1
                    End If

                    rst.MoveNext()

                End While
            End If
            ' Selects the first entry in CostType, which may be a type added by an earlier
            ' selection rather than one from this category.
            CostType.SelectedIndex() = 0
            rst.Close()

            objEasyAccess = Nothing

        End If


        Exit Sub
ErrorHandler:
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Like the other navigation buttons, this saves dirty data before redirecting.
        SaveDirtyData()
        Response.Redirect("SoftwareSchedule.aspx")
        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        ' Unlike the buttons above, this one redirects without calling SaveDirtyData.
        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub Finance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finance.Click
        ' Reloads this same page without saving first.
        Response.Redirect("SoftwareFinance.aspx")
    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        ' Goes to the profile page without saving first.
        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        ' Opens the help console without saving first.
        Response.Redirect("HelpConsole.aspx")
    End Sub
End Class
