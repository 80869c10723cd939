' A partial page class that handles the asset attributes screen's navigation: tab buttons,
' create-new actions, delete cancellation and logout. Most tab handlers call SaveDirtyData before
' redirecting to their page, so pending edits are kept when the user moves between asset screens.
' The create handlers reset shared Session keys for the record lock and highlighted component, and
' set a start flag that other pages can read. When Session("Tracing") is "False", errors jump to
' the ErrorHandler label and the handler exits silently. Otherwise errors propagate to the caller.
Partial Public Class AssetAttributes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The permission checks run only for "Contact" logins; other login types skip them. Any single
    ''' quote in the login ID is doubled, so a value like x'y is passed as x''y and stays valid
    ''' inside a SQL string literal.
    ''' </summary>
    Function SetLoginView()

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        If Session("LoginType") = "Contact" Then
            CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Read", "Asset")
            CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Create", "Asset")
            CheckPermissions(Replace(Session("LoginID"), "'", "''"), "Delete", "Asset")
        End If
ErrorHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Normal execution also falls through to the ErrorHandler label, which just exits; that label
    ''' is shared by the success and failure paths in every handler.
    ''' </summary>
    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Asset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("Asset.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Components_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Components.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetComponents.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Associations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Associations.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAssociations.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Cancels a pending delete confirmation. The Delete button's caption is looked up from
    ''' Application state by language plus " Delete"; for example, a language of "English" reads the
    ''' key "English Delete". The button is then re-enabled and Yes and No are disabled again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        DeleteAttribute.Text = Application.Item(Session("Language") & " Delete")
        DeleteAttribute.Enabled = True
        Yes.Enabled = False
        No.Enabled = False
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub CreateNewAsset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        CreateNewAsset.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' Uses ClearDirtyData rather than SaveDirtyData, so unsaved edits to the current asset are
        ' discarded before the new asset starts.
        ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        ' Each flag is removed and then added, so the key ends up holding "True" whether or not it
        ' existed before.
        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")
        ' Unbinds the search grid and resets it to page 0, so no earlier result rows or page index
        ' carry over.
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")
        ' Tabs that need an existing asset record are disabled while a new asset is being created.
        Components.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        ' The lock and highlight keys are removed again just before redirecting, so they are
        ' absent when Asset.aspx loads.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Response.Redirect("Asset.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles CreateNewComponent.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        ' The lock and highlight keys are removed before SaveDirtyData runs, so that call sees no
        ' current asset lock in Session.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        SaveDirtyData()
        Response.Redirect("Component.aspx")

ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetSchedule.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetFinance.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    Private Sub Attachments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attachments.Click

        If Session("Tracing") = "False" Then
            On Error GoTo ErrorHandler
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttachments.aspx")
ErrorHandler:
        Exit Sub
    End Sub

    ''' <summary>
    ''' No error handler or SaveDirtyData call here; pending edits are not saved on this route. The
    ''' Help and Licenses handlers behave the same way.
    ''' </summary>
    Private Sub AssetConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        AssetConsole.Click

        Response.Redirect("AssetConsole.aspx")
    End Sub

    Private Sub Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Logout.Click

        If Session("Tracing") = "False" Then
            ' Resume Next lets each remaining step run even if an earlier one fails.
            ' Session.Abandon and the redirect to Login therefore still happen after a failed lock
            ' release.
            On Error Resume Next
        End If
        Dim eaObjectResult As Object
        ' Selects every RecordLock row owned by this login, releasing all of its locks, not just
        ' the lock on the current asset. A login ID of x'y becomes LockOwner = 'x''y'.
        Dim eaWhereClause As String = "LockOwner = '" & Replace(Session("LoginID"), "'", "''") & "'"
        Dim eaObject1 As Object
        eaObject1 = CreateObject("EasyAccess.biz")
        eaObjectResult = eaObject1.EADelete("RecordLock", eaWhereClause, Session("LoginType"), Session("LoginID"), _
                                            Session.SessionID)
        eaObject1 = Nothing

        ''''EASuite - Globals - EACollectClassAttributes''''custom code below

        Dim eaObject2 As Object

        'Reset the IRLogin Fields to their original status

        eaObject2 = CreateObject("EasyAccess.biz")
        ' Reads the login ID, password and login type from Session. It must run before
        ' Session.Abandon.
        eaObjectResult = eaObject2.SaveLoginStatus(Session("LoginID"), Session("LoginIDPassword"), "Logged Out", _
                                                   Session.SessionID, Session("LoginType"))
        eaObject2 = Nothing
        ' Abandoning the session drops every Session key, including the lock and tracing values
        ' read above.
        Session.Abandon()
        Response.Redirect("Login.aspx")

ErrorHandler:
        Exit Sub

    End Sub

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click

        Response.Redirect("HelpConsole.aspx")
    End Sub

    Protected Sub Licenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Licenses.Click

        Response.Redirect("AssetLicenses.aspx")
    End Sub
End Class
