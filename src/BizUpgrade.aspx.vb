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

#Region "--- Yes Button (runs the upgrade script) ---"

    ''' <summary>
    ''' Runs the upgrade script the page shows (Page_Load has just read it again from its file), one
    ''' statement a line, skipping blank lines and "--" comments, then says how it went and disables
    ''' the buttons. A statement that fails is named in the message; -1 from EASQL is the expired
    ''' licence.
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("IsAdmin") = False Then Exit Sub
        Dim Agent As Object = CreateObject("BeldaLia.biz")
        Dim Statement As String
        Dim Failed As String = ""
        For Each Statement In Split(Replace(AboutBox.Text, vbCr, vbLf), vbLf)
            If Trim(Statement) <> "" And Left(Trim(Statement), 2) <> "--" And Failed = "" Then
                Try
                    If Agent.EASQL(Trim(Statement), Session("LoginType"), Session("LoginID"), Session.SessionID) = -1 Then Failed = "The .Biz server license has expired."
                Catch ex As Exception
                    Failed = "The upgrade stopped at: " & Trim(Statement) & " (" & ex.Message & ")"
                End Try
            End If
        Next
        Agent = Nothing
        If Failed = "" Then Failed = "The .Biz database upgrade has been completed."
        ErrorMessage.Text = "<script language=""vbscript"">MsgBox """ & Replace(Replace(Failed, """", "'"), vbLf, " ") & """, vbInformation, """ & Session("MsgBoxTitle") & """</script>"
        UpgradeDatabase.Enabled = False
        Yes.Enabled = False
        No.Enabled = False

    End Sub 'Yes_Click

#End Region

End Class'BizUpgrade
