' Runs the delete confirmation and navigation buttons of the software license page. Deleting takes
' two steps: RemoveComponent enables YesClick and NoClick and relabels itself as a question.
' YesClick then deletes the locked IndividualLicense row through the late-bound EasyAccess.biz
' object, resets paging and selection in session state, and rebinds the grid. NoClick restores the
' original buttons. Most navigation handlers call SaveDirtyData before redirecting, so pending
' edits carry over to the next page.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Convert
Imports System.Data.SqlClient


Partial Class SoftwareLicense
    Inherits System.Web.UI.Page

    
    
    Private Sub YesClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesClick.Click
        ' Errors are swallowed only when Tracing is exactly "False": execution jumps to ExitSub
        ' and the handler ends silently. With any other value, exceptions surface.
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        Dim retval
        Dim args(255)
        Dim WhereClause As String
        ' The lock ID is concatenated as is, so a stored value of 42 gives "IndividualLicenseID =
        ' 42". This handler depends on that session key having been set earlier.
        WhereClause = "IndividualLicenseID = " & Session("RecordlockIndividualLicenseID")
        Dim myEasyAccess = CreateObject("EasyAccess.biz")
        ' Besides the table and filter, EADelete receives the login type, login ID and session ID.
        retval = myEasyAccess.EADelete("IndividualLicense", WhereClause, Session("LoginType"), Session("LoginID"), Session.SessionID)
        myEasyAccess = Nothing
        ' Button captions are looked up in the application-level Item table by language plus a
        ' fixed suffix, such as the language followed by " Delete".
        RemoveComponent.Text = Application("Item")(Session("Language") & " Delete")
        RemoveComponent.Enabled = True
        YesClick.Enabled = False
        NoClick.Enabled = False
        ' The stored page index and the grid's CurrentPageIndex are both reset to 0, so the rebind
        ' below starts on the first page.
        Session.Remove("SoftwareLicensesPageIndex")
        Session.Add("SoftwareLicensesPageIndex", Convert.ToInt32(0))
        DataGrid1.CurrentPageIndex = 0
        ' Dropping the highlight and lock keys leaves no row selected. ClearDirtyData and
        ' Clear_info then run before BindData reloads the grid.
        Session.Remove("HighlightedSoftwareLicenseID")
        Session.Remove("RecordlockIndividualLicenseID")
        ClearDirtyData()
        Clear_info()
        BindData()
ExitSub:
    End Sub
        
    Private Sub RemoveComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveComponent.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        ' First step of the confirmation: Yes and No become usable while Delete is disabled until
        ' one of them is clicked.
        YesClick.Enabled = True
        NoClick.Enabled = True
        RemoveComponent.Text = Application("Item")(Session("Language") & " Are You Sure?")
        RemoveComponent.Enabled = False
ExitSub:
    End Sub

    Private Sub NoClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoClick.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        YesClick.Enabled = False
        NoClick.Enabled = False
        RemoveComponent.Text = Application("Item")(Session("Language") & " Delete")
        RemoveComponent.Enabled = True
ExitSub:
    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so it runs only if it is attached to an event elsewhere.
    ''' </summary>
    Private Sub Incident_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("Software.aspx")
ExitSub:
    End Sub

    Private Sub ChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePassword.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("ChangePassword.aspx")
ExitSub:
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one discards pending edits with ClearDirtyData
    ''' instead of saving them. It sets the StartNewSoftware and CreateNewSoftware flags before
    ''' redirecting to Software.aspx.
    ''' </summary>
    Private Sub CreateNewSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewSoftware.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewSoftware")
        Session.Add("StartNewSoftware", "True")
        ClearDirtyData()
        DataGrid1.DataSource = Nothing
        DataGrid1.CurrentPageIndex = 0
        DataGrid1.DataBind()
        PageLabel1.Text = ""
        PageLabel1.Visible = False
        DataGrid1.Visible = False
        NumFoundLabel.Text = ""
        Session.Remove("CreateNewSoftware")
        Session.Add("CreateNewSoftware", "True")
        Licenses.Enabled = False
        Attributes.Enabled = False
        Finances.Enabled = False
        Schedule.Enabled = False
        Associations.Enabled = False
        Attachments.Enabled = False
        Audit.Enabled = False
        Session.Remove("SoftwareHighlightedComponentID")
        Response.Redirect("Software.aspx")
ExitSub:
    End Sub

    Private Sub Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAudit.aspx")
ExitSub:
    End Sub

    Private Sub Attributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attributes.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareAttributes.aspx")
ExitSub:
    End Sub

    ''' <summary>
    ''' These session keys are cleared and StartNewComponent is set before the error guard, so they
    ''' change even if SaveDirtyData later fails.
    ''' </summary>
    Private Sub CreateNewComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewComponent.Click
        Session.Remove("RecordLockSoftwareIDTryAndGetLock")
        Session.Remove("RecordlockSoftwareID")
        Session.Remove("SoftwareHighlightedComponentID")
        Session.Remove("StartNewComponent")
        Session.Add("StartNewComponent", "True")
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("Component.aspx")
ExitSub:
    End Sub

    Private Sub Schedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schedule.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareSchedule.aspx")
ExitSub:
    End Sub

    Private Sub Finances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finances.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ExitSub
        End If
        SaveDirtyData()
        Response.Redirect("SoftwareFinance.aspx")
ExitSub:
    End Sub

    ''' <summary>
    ''' This handler has no error guard and does not call SaveDirtyData, so unsaved edits are not
    ''' kept when moving to AssetConsole.aspx.
    ''' </summary>
    Private Sub SoftwareConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftwareConsole.Click
        Response.Redirect("AssetConsole.aspx")
    End Sub
    
End Class
