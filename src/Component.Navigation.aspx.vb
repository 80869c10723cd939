' Event handlers for the page's navigation buttons, each of which sends the browser to another
' page. Most handlers first call SaveDirtyData and then redirect, so pending edits persist before
' the page is left. CreateNewAsset instead resets session keys before opening Asset.aspx.
' CreateNewComponent clears the current data and its dirty state before reopening Component.aspx.
' Every handler installs the same error handling, controlled by the shared Session "Tracing"
' value.
Partial Public Class c
    Inherits System.Web.UI.Page

    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        ' The error trap is installed only when Session "Tracing" is exactly "False"; the
        ' MyErrorHandler label is empty, so an error then ends the handler quietly, while any
        ' other value, or none, lets errors propagate.
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        ' Saving happens before the redirect because Response.Redirect ends processing of this
        ' request.
        SaveDirtyData()
        Response.Redirect("ComponentAttachments.aspx")

MyErrorHandler:

    End Sub

    Private Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        SaveDirtyData()
        Response.Redirect("ComponentAttributes.aspx")
MyErrorHandler:

    End Sub

    Private Sub Finances_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        SaveDirtyData()
        Response.Redirect("ComponentFinances.aspx")
MyErrorHandler:

    End Sub

    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        SaveDirtyData()
        Response.Redirect("ComponentAudit.aspx")

MyErrorHandler:

    End Sub

    Private Sub CreateNewAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        ' The lock and highlight keys are removed so Asset.aspx does not start from a previously
        ' selected asset.
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Session.Remove("StartNewAsset")
        ' The flag is stored as the string "True", in the same string form the code uses for
        ' "Tracing".
        Session.Add("StartNewAsset", "True")

        Session.Remove("CreateNewAsset")
        Session.Add("CreateNewAsset", "True")

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")
MyErrorHandler:

    End Sub

    Private Sub ChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")

MyErrorHandler:

    End Sub

    Private Sub CreateNewComponent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then On Error GoTo MyErrorHandler

        ' Unsaved edits are discarded here rather than saved.
        ClearData()
        ClearDirtyData()

        Response.Redirect("Component.aspx")
MyErrorHandler:

    End Sub

End Class
