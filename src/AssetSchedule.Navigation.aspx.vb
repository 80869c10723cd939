' Handles the schedule page's delete confirmation, its navigation buttons and the start of a new
' asset or component. Unless the session's Tracing value is "False", errors surface normally;
' otherwise each handler jumps to its end label on error. Leaving for another asset page first
' saves pending edits, while deleting, clearing or starting a new asset discards them. Deletion
' runs through the Yes/No pair, and both buttons restore the Delete button afterwards. Session
' flags tell the next page how to start.
Imports FreeTextBoxControls
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Confirms a pending delete. A DBID of "42" gives the filter "ScheduleID = 42", while
    ''' unparsable text leaves the value at 0 and gives "ScheduleID = 0".
    ''' </summary>
    Private Sub Yes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Yes.Click
        If Session("Tracing") = "False" Then
            ' On error, control jumps to L0, so the Delete button and the confirmation pair are
            ' still reset.
            On Error GoTo L0
        End If
        ClearDirtyData()
        ' Pending edits are cleared before the login check, so a timed-out session still drops
        ' them.
        If Session("LoggedIn") Is Nothing Then
            Response.Redirect("Login.aspx?SessionTimeout=True")
        End If
        Dim result As String
        Dim scheduleRecordset As ADODB.Recordset = New ADODB.Recordset
        Dim scheduleIDValue As Long
        Long.TryParse(DBID.Text, scheduleIDValue)
        Dim sql As String = "ScheduleID = " & scheduleIDValue.ToString()
        Dim bizObject = CreateObject("EasyAccess.biz")
        result = bizObject.EADelete("Schedule", sql, Session("LoginType"), Session("LoginID"), Session.SessionID)
        bizObject = Nothing

        ' Clearing the form and rebinding removes the deleted row from view.
        Clear_Info()
        BindData()

        ' Captions come from Application keys built from the language, so a Language of "English"
        ' reads "English Save".
        SaveSchedule.Text = Application(Session("Language") & " Save")
        Session.Remove("HighlightedAssetScheduleID")

' Reached after a successful delete and after a trapped error.
L0:
        RemoveSchedule.Text = Application(Session("Language") & " Delete")
        RemoveSchedule.Enabled = True

        Yes.Enabled = False
        No.Enabled = False
    End Sub
    ''' <summary>
    ''' Cancels the delete by resetting the same controls as the end of Yes_Click, without calling
    ''' the business object.
    ''' </summary>
    Private Sub No_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles No.Click
        RemoveSchedule.Text = Application(Session("Language") & " Delete")
        RemoveSchedule.Enabled = True

        Yes.Enabled = False
        No.Enabled = False
    End Sub

    ''' <summary>
    ''' If an error is trapped, Return is skipped and the function yields the default Date value.
    ''' </summary>
    Function GetServerTime() As Date
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Dim bizObject = CreateObject("EasyAccess.biz")
        Dim serverTime As Date = bizObject.GetServerTime
        bizObject = Nothing
        Return serverTime
L0:
    End Function

    ''' <summary>
    ''' The console page's URL is read from the session. Edits are saved before the redirect so they
    ''' are not lost.
    ''' </summary>
    Private Sub MainConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect(Session("ConsolePage"))
L0:
    End Sub
    Private Sub Attributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttributes.aspx")
L0:
    End Sub
    Private Sub Finances_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetFinance.aspx")
L0:
    End Sub
    Private Sub Attachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Attachments.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetAttachments.aspx")
L0:
    End Sub
    Private Sub Audit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("AssetAudit.aspx")
L0:
    End Sub

    Private Sub ChangeMyProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeMyProfile.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        SaveDirtyData()
        Response.Redirect("ChangeProfile.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Discards edits and clears the record-lock and highlight keys. It also sets the StartNewAsset
    ''' and CreateNewAsset flags so that Asset.aspx opens blank.
    ''' </summary>
    Private Sub CreateNewAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewAsset.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ClearDirtyData()
        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Session.Remove("StartNewAsset")
        Session.Add("StartNewAsset", "True")

        ' Empties the grid and disables the asset tabs, because no asset is selected.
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
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False

        Session.Remove("RecordLockAssetIDTryAndGetLock")
        Session.Remove("RecordlockAssetID")
        Session.Remove("AssetHighlightedComponentID")

        Response.Redirect("Asset.aspx")
L0:
    End Sub
    ''' <summary>
    ''' Only sets the flag read by Component.aspx. Pending edits are neither saved nor cleared.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")

        Response.Redirect("Component.aspx")
L0:
    End Sub

    ''' <summary>
    ''' Drops pending edits and blanks the form. The caption returns to Save because no record is
    ''' loaded.
    ''' </summary>
    Private Sub ClearSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearSchedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo L0
        End If
        ClearDirtyData()
        Clear_Info()
        SaveSchedule.Text = Application(Session("Language") & " Save")
L0:
    End Sub

End Class
