' Manages the project items page's form values cached in Session, along with two of its event
' handlers. ClearDirtyData drops every cached ProjectItems field value and the resource selection.
' Changing the phase copies the phase text into Tier2, turns on phase filtering, discards the
' highlighted row and the page index, then rebinds the list. The worklog button saves the form
' state before redirecting to the worklog page.
Partial Class ProjectItems
    Inherits System.Web.UI.Page

    Sub ClearDirtyData()
        Session.Remove("ProjectItemsPhase")
        Session.Remove("ProjectItemsName")
        Session.Remove("ProjectItemsSequence")
        Session.Remove("ProjectItemsDescription")
        Session.Remove("ProjectItemsStatus")
        Session.Remove("ProjectItemsItemType")
        Session.Remove("ProjectItemsPriority")
        Session.Remove("ProjectItemsProjectedCost")
        Session.Remove("ProjectItemsCurrentCost")
        Session.Remove("ProjectItemsActualCost")
        Session.Remove("ProjectItemsPercentageCompleted")
        Session.Remove("ProjectItemsProposedStart")
        Session.Remove("ProjectItemsActualStart")
        Session.Remove("ProjectItemsProposedEnd")
        Session.Remove("ProjectItemsActualEnd")
        Session.Remove("ProjectItemsDeadline")
        Session.Remove("ProjectItemsAuditDate")
        Session.Remove("ProjectItemsCompany")
        Session.Remove("ProjectItemsBusinessUnit")
        Session.Remove("ProjectItemsSite")
        Session.Remove("ProjectItemsOrganization")
        Session.Remove("ProjectItemsDepartment")
        Session.Remove("ProjectItemsAssignedTo")
        Session.Remove("ProjectItemsTier1")
        Session.Remove("ProjectItemsTier2")
        Session.Remove("ProjectItemsTier3")
        Session.Remove("ProjectItemsTier4")
        Session.Remove("ProjectSelectResource")
    End Sub
    Private Sub Phase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Phase.SelectedIndexChanged

        If Not IsNothing(Phase.SelectedItem) Then
            Tier2.Text = Phase.SelectedItem.Text
        End If
        Session.Remove("ShowPhaseItems")
        Session.Add("ShowPhaseItems", True)
        ' Dropping the stored highlight and page index means BindData1 sees no earlier row or page
        ' left over from the previous phase.
        Session.Remove("HighlightedProjectItemID")
        Session.Remove("ProjectItemsPageIndex")
        BindData1()

    End Sub

    Private Sub Worklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Worklog.Click
        ' The handler is installed only when Tracing is exactly "False"; any error then jumps to
        ' the label and the method ends without raising it, otherwise errors propagate.
        If (Session("Tracing") = "False") Then On Error GoTo ErrorHandler
        ' Saving first keeps the entered values in Session across the redirect away from this
        ' page.
        SaveDirtyData()
        Response.Redirect("ProjectWorklog.aspx")
ErrorHandler:
    End Sub

End Class
