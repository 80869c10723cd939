' Sets English hover tooltips on the page's input fields, labels and buttons, and handles the
' search button by calling SaveDirtyData before sending the browser to the project search page.
Partial Public Class Project
    Inherits System.Web.UI.Page

    Private Sub LoadToolTips()
        ' Tooltips are assigned only when the session language is exactly "English"; any other
        ' value leaves them as they were.
        If Session("Language") = "English" Then
            'Tooltips
            Status.ToolTip = "Please specify the Status of the Project"
            Priority.ToolTip = "Please specify the Priority of the Project"
            PriorityLabel.ToolTip = "Please specify the Priority of the Project"
            ProjectNameLabel.ToolTip = "Please specify the Project Name"
            Location.ToolTip = "Please specify the Location of the Project"
            ' Label1 gets the same text as Location, so the label and its field show matching
            ' help.
            Label1.ToolTip = "Please specify the Location of the Project"
            Comment.ToolTip = "Please specify a Comment or Note about the Project"
            ReceivedDateLabel.ToolTip = "Please specify the Received Date of the Project"
            DeployedDateLabel.ToolTip = "Please specify the Deployed Date of the Project"
            Clear.ToolTip = "Click here to clear the Project information"
            Save.ToolTip = "Click here to Save the Project"
            Delete.ToolTip = "Click here to Delete the Project"
            DBID.ToolTip = "Unique Database Identifier"
            DBIDLabel.ToolTip = "Unique Database Identifier"
            Yes.ToolTip = "Click here to Confirm deleting the Project"
            No.ToolTip = "Click here to NOT delete the Project"
            SearchButton.ToolTip = "Click here to Search for Projects"
        End If
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' Runs before the redirect so the save happens while this page's request is still being
        ' handled.
        SaveDirtyData()
        ' This single-argument overload ends the current response, so no code after it runs.
        Response.Redirect("ProjectSearch.aspx")
    End Sub

End Class
