' Switches the page to showing SLA violations by resetting the session's view mode and saved grid
' page, then rebinding the grid from its first page.
Partial Class SLAStatistics
    Inherits System.Web.UI.Page

#Region " Show SLA Violations "

    Private Sub ShowSLAViolations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSLAViolations.Click
        ' Errors go to the handler only when session tracing is "False"; otherwise they propagate
        ' unhandled.
        If Session("Tracing") = "False" Then On Error GoTo errorHandler
        Session.Remove("SLAStats")
        Session.Add("SLAStats", "Violations")
        Session.Remove("SLAStatisticsDatagridPage")

        DataGrid1.CurrentPageIndex = 0
        BindData()

        Exit Sub
errorHandler:

        DisplayError("An error has occured while attempting to retrieve SLA violations.")

    End Sub
#End Region

End Class
