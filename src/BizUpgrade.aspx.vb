Partial Class BizUpgrade
    Inherits System.Web.UI.Page

#Region "--- No Button (Upgrade Database - V1.0 to V1.1) ---"

    ''' <summary>
    ''' Cancels the confirmation by restoring and re-enabling the upgrade button and disabling Yes
    ''' and No again.
    ''' </summary>
    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        UpgradeDatabase.Text = "Upgrade .Biz from v1.0 to v1.1"
        UpgradeDatabase.Enabled = (CBool(True))
        Yes.Enabled = (CBool(False))
        No.Enabled = (CBool(False))

    End Sub 'No_Click

#End Region

End Class'BizUpgrade
