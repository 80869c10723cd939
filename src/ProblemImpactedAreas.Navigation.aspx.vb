' Handles this page's navigation clicks, each of which sends the browser to another page with
' Response.Redirect. Three handlers first save pending edits with SaveDirtyData, and some also set
' a session flag to "True" for the page they open. When the session value Tracing is "False", an
' error jumps to a routine that calls showError and then still reaches the redirect.
Partial Public Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

    Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
        Response.Redirect("HelpConsole.aspx")
    End Sub

    Private Sub ResolutionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResolutionButton.Click

        ' When Tracing holds any value other than "False", no error handler is set, so errors
        ' propagate normally.
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorRoutine
        End If

        SaveDirtyData()
        ' On success this jump skips showError. After an error, control runs through showError and
        ' falls into the redirect.
        GoTo l_MainLogic


ErrorRoutine:
        showError("", Err, "System", "...A System Error has occured. Please contact your System Administrator.")
l_MainLogic:

        Response.Redirect("ProblemResolution.aspx")

    End Sub

    Private Sub IncidentConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncidentConsole.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorRoutine
        End If

        SaveDirtyData()
        ' This runs only after SaveDirtyData succeeds, so a save error leaves the flag unset.
        Session.Remove("JustLoggedIn")
        Session.Add("JustLoggedIn", "True")
        GoTo l_MainLogic


ErrorRoutine:
        showError("", Err, "System", "...A System Error has occured. Please contact your System Administrator.")
l_MainLogic:

        Response.Redirect("IncidentConsole.aspx")
    End Sub

    Private Sub MyProblemsRequests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyProblemsRequests.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorRoutine
        End If

        SaveDirtyData()
        Session.Remove("OpenProblemRedirect")
        Session.Add("OpenProblemRedirect", "True")

        GoTo l_MainLogic
ErrorRoutine:
        showError("", Err, "System", "...A System Error has occured. Please contact your System Administrator.")

l_MainLogic:
        Response.Redirect("ProblemSearch.aspx")

    End Sub

    Private Sub NewProblemRequests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewProblemRequests.Click
        If Session("Tracing") = "False" Then
            On Error GoTo ErrorRoutine
        End If

        ' Unlike the other handlers, this one does not call SaveDirtyData, so unsaved edits are
        ' not saved before Problem.aspx opens.
        Session.Remove("StartNewProblem")
        Session.Add("StartNewProblem", "True")

        GoTo l_MainLogic
ErrorRoutine:
        showError("", Err, "System", "...A System Error has occured. Please contact your System Administrator.")

l_MainLogic:
        Response.Redirect("Problem.aspx")
    End Sub

End Class
