Imports System.Web.UI.WebControls

Partial Class ComponentFinances
    Inherits System.Web.UI.Page

#Region " Code for No Event Date "

    ''' <summary>
    ''' Returns the time reported by the late-bound business object. When the error handler catches
    ''' a failure, the function ends without assigning a result, so it returns the default Date
    ''' value (midnight, 1 January of year 1).
    ''' </summary>
    Public Function GetServerTime() As Date
        ' Errors go to InternalError, which just ends the routine, unless Tracing is "False". In
        ' that case the next line removes the handler and errors are raised to the caller. Every
        ' handler in this file sets up errors in this same order.
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        Dim obj As Object = CreateObject("EasyAccess.biz")
        GetServerTime = obj.GetServerTime()
        obj = Nothing
        Exit Function
InternalError:
    End Function

#End Region

#Region " Code to Remove and Delete a Finance "

    Private Sub RemoveFinance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFinance.Click
        ' DBID holds the ID of the finance picked in the grid, and empty means nothing is picked.
        ' Messages are sent as a client-side VBScript MsgBox inside the ErrorMessage label. The
        ' text is read from Application state under a key made of the session language, a space
        ' and the English phrase.
        If IsNothing(DBID.Text) Or DBID.Text = "" Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Application(Session("Language") & " Please select a Finance to delete.") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Deleting a finance requires the Asset Delete permission. Apostrophes in the login ID are
        ' doubled before the check, as for an SQL string literal.
        If Not CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset") Then
            ErrorMessage.Text = "<script language=""vbscript"">MsgBox ""You do not have Asset Delete permission."", vbInformation, """ & Session("MsgBoxTitle") & """</script>"
            Exit Sub
        End If
        ' Deleting takes two steps. This click only turns the Delete button into a disabled,
        ' localized confirmation prompt and enables Yes and No. Yes_Click performs the delete, and
        ' both No_Click and a finished delete restore the button.
        RemoveFinance.Text = Application(Session("Language") & " Are you sure?")
        RemoveFinance.Enabled = False
        Yes.Enabled = True
        No.Enabled = True
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        ' An expired session has no LoggedIn entry, so the user is sent to log in again before any
        ' data is touched.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsResults As New ADODB.Recordset, strResults As String
        Dim strCriteria As String, obj As Object

        ' Val keeps only the leading number of the text, so only digits reach the criteria. For
        ' example, "42" gives "FinanceID = 42", and non-numeric text gives "FinanceID = 0".
        strCriteria = "FinanceID = " & Val(DBID.Text)

        obj = CreateObject("EasyAccess.biz")
        ' The delete goes through the business object along with the login type, login ID and
        ' session ID, as every data call in this file does.
        strResults = obj.EADelete("Finance", strCriteria, Session("LoginType"), Session("LoginID"), Session.SessionID)
        obj = Nothing

        ' After the delete, the page state is reset. The highlight entry is dropped because it
        ' holds a row position on the grid page, which after rebinding would point at another
        ' record.
        Clear_Info()
        BindData()
        SaveFinance.Text = Application(Session("Language") & " Save")
        Session.Remove("HighlightedComponentFinanceID")

        ' These four lines match No_Click and end the confirmation step.
        RemoveFinance.Text = Application(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False

        Exit Sub
InternalError:
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        RemoveFinance.Text = Application(Session("Language") & " Delete")
        RemoveFinance.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' SaveDirtyData runs before leaving so the entries typed here can be restored on return. The
    ''' target page is read from the session.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
        Exit Sub
InternalError:
    End Sub

#End Region

    ''' <summary>
    ''' Same pattern as MainConsole_Click, but with a fixed target page.
    ''' </summary>
    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("ComponentAttributes.aspx")
        Exit Sub
InternalError:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        SaveDirtyData()
        Response.Redirect("ComponentAudit.aspx")
        Exit Sub
InternalError:
    End Sub

    ''' <summary>
    ''' Starting a new asset discards this page's entries through ClearDirtyData rather than saving
    ''' them. It also clears the asset lock and highlight keys, and sets StartNewAsset and
    ''' CreateNewAsset to "True" before going to Asset.aspx.
    ''' </summary>
    Private Sub CreatetNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatetNewAsset.Click
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")

        Components.Enabled = False
        Attributes.Enabled = False
        Finance.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")
        Exit Sub
InternalError:
    End Sub
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0

        Session.Remove("RecordLockComponentIDTryAndGetLock")
        Session.Remove("RecordlockComponentID")
        Session.Remove("HighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        ' SaveDirtyData must run after the lock key is removed. Session keys ignore case, so
        ' "RecordlockComponentID" is the same entry SaveDirtyData checks, and ComponentID is left
        ' as it was instead of being overwritten with a locked component.
        SaveDirtyData()
        Response.Redirect("Component.aspx")
        Exit Sub
InternalError:
    End Sub
    ''' <summary>
    ''' Choosing a cost center code fills in its name. The name is written over the first item of
    ''' CostCenterName and selected rather than added, so that list needs at least one item. If
    ''' several distinct names match, the last one read stays.
    ''' </summary>
    Private Sub CostCenterCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCenterCode.SelectedIndexChanged
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsResults As New ADODB.Recordset, intCount
        Dim strCriteria As String, obj As Object
        Dim displayitem As String
        intCount = 0
        'Populate forms
        displayitem = CostCenterCode.SelectedItem.Text
        If Not IsNothing(CostCenterCode.SelectedItem) And Not Trim(displayitem) = "" Then
            intCount = 0

            obj = CreateObject("EasyAccess.biz")
            ' Apostrophes in the code are doubled so the text stays inside the SQL literal. For
            ' example, a code O'B is sent as 'O''B'.
            rsResults = obj.EASelect("Select Distinct CostCenterName " & " FROM CostCenter where EAModule='Asset' and CostCenterCode='" & Replace(displayitem, "'", "''") & "'", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            If Not rsResults.EOF Then
                rsResults.MoveFirst()
                Do While Not rsResults.EOF
                    If Not IsDBNull(rsResults.Fields("CostCenterName").Value) Then
                        CostCenterName.Items(0).Text = rsResults.Fields("CostCenterName").Value
                        CostCenterName.Items(0).Value = rsResults.Fields("CostCenterName").Value

                        CostCenterName.SelectedIndex = 0
                    End If
                    rsResults.MoveNext()
                Loop
            Else
            End If

            rsResults.Close()
        End If

        Exit Sub
InternalError:
    End Sub
    ''' <summary>
    ''' This is the reverse lookup: choosing a name writes a matching code into the first item of
    ''' CostCenterCode. Codes come sorted ascending and each one overwrites the previous, so with
    ''' codes 100 and 200 for one name, 200 ends up selected.
    ''' </summary>
    Private Sub CostCenterName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCenterName.SelectedIndexChanged
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsResults As New ADODB.Recordset, intCount
        Dim strCriteria As String, obj As Object
        Dim displayitem As String
        intCount = 0
        'Populate forms
        displayitem = CostCenterName.SelectedItem.Text
        If Not IsNothing(CostCenterName.SelectedItem) And Not Trim(displayitem) = "" Then
            intCount = 0

            obj = CreateObject("EasyAccess.biz")
            rsResults = obj.EAGet("CostCenter", "CostCenterCode", "CostCenterName = '" & Replace(displayitem, "'", "''") & "'", 9999, "CostCenterCode Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing

            If Not rsResults.EOF Then
                rsResults.MoveFirst()
                Do While Not rsResults.EOF
                    If Not IsDBNull(rsResults.Fields("CostCenterCode").Value) Then
                        CostCenterCode.Items(0).Text = rsResults.Fields("CostCenterCode").Value
                        CostCenterCode.Items(0).Value = rsResults.Fields("CostCenterCode").Value

                        CostCenterCode.SelectedIndex = 0
                    End If
                    rsResults.MoveNext()
                Loop
            Else
            End If

            rsResults.Close()
        End If

        Exit Sub
InternalError:
    End Sub

    ''' <summary>
    ''' Choosing a cost category rebuilds the CostType list with the types in that category.
    ''' </summary>
    Private Sub CostCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CostCategory.SelectedIndexChanged
        On Error GoTo InternalError
        If Session("Tracing") = "False" Then On Error GoTo 0
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If

        Dim rsResults As New ADODB.Recordset, intCount
        Dim strCriteria As String, obj As Object
        Dim displayitem As String
        intCount = 0
        'Populate forms
        displayitem = CostCategory.SelectedItem.Text
        If Not IsNothing(CostCategory.SelectedItem) And Not Trim(displayitem) = "" Then
            intCount = 0

            obj = CreateObject("EasyAccess.biz")
            rsResults = obj.EAGet("CostCategorization", "Type", "Category = '" & Replace(displayitem, "'", "''") & "'", 9999, "Type  Asc", Session("LoginType"), Session("LoginID"), Session.SessionID)
            obj = Nothing
            ' The list is emptied and a blank item is added first. This means types from the old
            ' category never remain, and index 0 always exists even when no rows match.
            CostType.Items.Clear()
            CostType.Items.Add("")

            If Not rsResults.EOF Then
                rsResults.MoveFirst()
                Do While Not rsResults.EOF
                    If Not IsDBNull(rsResults.Fields("Type").Value) Then
                        ' Each type is used as both the text and the value, so the value that
                        ' RestoreDirtyData later looks up is the type text itself.
                        CostType.Items.Add(New ListItem(rsResults.Fields("Type").Value, rsResults.Fields("Type").Value))
                        intCount = intCount + 1
                    End If
                    rsResults.MoveNext()
                Loop
            End If
            ' Selecting the blank item leaves the type unchosen, so any earlier type choice is
            ' lost after every category change.
            CostType.SelectedIndex = 0

            rsResults.Close()
        End If

        Exit Sub
InternalError:
    End Sub

    ''' <summary>
    ''' Unlike MainConsole_Click, this handler and the next two redirect without calling
    ''' SaveDirtyData, so unsaved entries on this page are not kept.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssetConsole.Click

        Response.Redirect("AssetConsole.aspx")

    End Sub

    Private Sub LinkButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkButton3.Click

        Response.Redirect("ChangeProfile.aspx")
    End Sub

    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")

    End Sub


End Class
