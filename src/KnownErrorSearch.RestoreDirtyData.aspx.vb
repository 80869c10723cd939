Imports System
Imports System.Web.HttpContext
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class KnownErrorSearch
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each session value is copied back only if its key is set, so fields never saved keep their
    ''' page defaults.
    ''' </summary>
    Private Sub RestoreDirtyData()
        'To restore previously saved Dirty Data in text boxes and DropDownLists

        If IsNothing(Session("KnownErrorKnownErrorID")) = False Then
            ' The session item is an Object and is converted to text on assignment.
            KnownErrorID.Text = Session.Item("KnownErrorKnownErrorID")
        End If
        If IsNothing(Session("KnownErrorSDate")) = False Then
            SDate.Text = Session.Item("KnownErrorSDate")
        End If

        If IsNothing(Session("KnownErrorEDate")) = False Then
            EDate.Text = Session.Item("KnownErrorEDate")
        End If

        If IsNothing(Session("KnownErrorAdvancedSearchCriteria")) = False Then
            AdvancedSearchCriteria.Text = Session.Item("KnownErrorAdvancedSearchCriteria")
        End If

        If IsNothing(Session("KnownErrorAssignedTo")) = False Then
            ' The item whose text matches the saved text is selected; if none matches, the
            ' selection is cleared.
            AssignedTo.SelectedIndex = AssignedTo.Items.IndexOf(AssignedTo.Items.FindByText(CStr(Session.Item("KnownErrorAssignedTo"))))
        End If

        If IsNothing(Session("KnownErrorAssignToGroup")) = False Then
            AssignToGroup.SelectedIndex = 0
            AssignToGroup.SelectedItem.Text = Session.Item("KnownErrorAssignToGroup")
        End If

        If IsNothing(Session("KnownErrorManager")) = False Then
            Manager.SelectedIndex = 0
            Manager.SelectedItem.Text = Session.Item("KnownErrorManager")
        End If

        If IsNothing(Session("KnownErrorCompanyDropDown")) = False Then
            CompanyDropDown.SelectedIndex = 0
            CompanyDropDown.SelectedItem.Text = Session.Item("KnownErrorCompanyDropDown")
        End If

        If IsNothing(Session("KnownErrorImpact")) = False Then
            Impact.SelectedIndex = 0
            Impact.SelectedItem.Text = Session.Item("KnownErrorImpact")
        End If


        If IsNothing(Session("KnownErrorPriority")) = False Then
            Priority.SelectedIndex = 0
            Priority.SelectedItem.Text = Session.Item("KnownErrorPriority")
        End If

        If IsNothing(Session("KnownErrorStatusDropDownList")) = False Then
            Statusdropdownlist.SelectedIndex = 0
            Statusdropdownlist.SelectedItem.Text = Session.Item("KnownErrorStatusDropDownList")
        End If

        If IsNothing(Session("KnownErrorSortBy")) = False Then
            SortBy.SelectedIndex = 0
            SortBy.SelectedItem.Text = Session.Item("KnownErrorSortBy")
        End If

        If IsNothing(Session("KnownErrorSortOrder")) = False Then
            SortOrder.SelectedIndex = 0
            SortOrder.SelectedItem.Text = Session.Item("KnownErrorSortOrder")
        End If

        If IsNothing(Session("KnownErrorPreSavedCriteria")) = False Then
            PreSavedCriteria.SelectedIndex = 0
            PreSavedCriteria.SelectedItem.Text = Session.Item("KnownErrorPreSavedCriteria")
        End If

    End Sub

    ''' <summary>
    ''' Errors are trapped only when Session("Tracing") is exactly "False"; if it is unset or any
    ''' other value, errors reach the caller.
    ''' </summary>
    Private Sub Resolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Resolution.Click
        'DESCRIPTION:  This is executed when Resolution button is clicked
        'INPUT: KnownErrorID (if there is one)

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' This must run before the redirect, because Response.Redirect ends the response and no
        ' later line runs.
        Call savedirtydata()

        Response.Redirect("KnownErrorResolution.aspx")

        ' This keeps the normal path from falling into the error label.
        Exit Sub

' Any trapped error lands here and the sub ends with no message or redirect, so the user stays on
' this page.
PROC_ERR:
    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        'DESCRIPTION:  This is executed when Start New Incident link button is clicked
        'INPUT: KnownErrorID (if there is one)

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        Call savedirtydata()

        Response.Redirect("IncidentConsole.aspx")

        Exit Sub

PROC_ERR:
    End Sub

    Private Sub StartNewKnownError_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartNewKnownError.Click
        'DESCRIPTION:  This is executed when Start New KnownError link button is clicked
        'INPUT: None

        If Session("Tracing") = "False" Then On Error GoTo PROC_ERR

        ' This must run before the redirect; nothing after Response.Redirect runs.
        Call ClearDirtydata()
        Response.Redirect("KnownError.aspx")

        Exit Sub

PROC_ERR:
    End Sub

    ''' <summary>
    ''' Unlike the other links, this one does not save the search fields before leaving the page.
    ''' </summary>
    Private Sub HelpLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        'DESCRIPTION:  This is executed when the Help link button is clicked
        Response.Redirect("HelpConsole.aspx")
    End Sub


End Class
