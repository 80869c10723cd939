' Labels and buttons on the service request page get their display text in the language held in
' the session. Translate pulls each caption from application-wide state, and LoadToolTip sets
' hover hints written in English. Both read the same session "Language" value. Translate builds a
' lookup key from that value, while LoadToolTip only compares it with "English".
#Region "Imports statements"

Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.Mail

#End Region

Partial Public Class PreDefinedServiceRequest
    Inherits System.Web.UI.Page



#Region "Control Declarations"

#End Region

    ''' <summary>
    ''' Each caption is looked up in Application state under a key made of the session language, a
    ''' space and a fixed phrase. For example, a language of "French" looks up "French Summary". The
    ''' language names and phrase keys must therefore match how the Application entries were stored,
    ''' including the single space.
    ''' </summary>
    Public Sub Translate()

        '*************************    
        'Item TEXT DETAILS
        '*************************

        IncidentDescriptionLabel.Text = Application.Item(Session.Item("Language") & " Incident Description")
        SummaryLabel.Text = Application.Item(Session.Item("Language") & " Summary")
        StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        Categorizationlabel.Text = Application.Item(Session.Item("Language") & " Categorization")
        ' The four controls named Product, Version, Platform and Database take the generic
        ' captions Tier 1 to Tier 4. Their text comes from the tier phrases, not from their
        ' control names.
        ProductLabel.Text = Application.Item(Session.Item("Language") & " Tier 1")
        VersionLabel.Text = Application.Item(Session.Item("Language") & " Tier 2")
        Platformlabel.Text = Application.Item(Session.Item("Language") & " Tier 3")
        DatabaseLabel.Text = Application.Item(Session.Item("Language") & " Tier 4")
        PriorityLabel.Text = Application.Item(Session.Item("Language") & " Priority")
        SLALabel.Text = Application.Item(Session.Item("Language") & " SLA")
        Assignmentlabel.Text = Application.Item(Session.Item("Language") & " Assignment")
        ' The Assign control gets the caption for the phrase "Group", not "Assign".
        Assign.Text = Application.Item(Session.Item("Language") & " Group")
        AssignedToLabel.Text = Application.Item(Session.Item("Language") & " Assigned To")

        ' Button and link captions come from the same language-keyed lookup as the field labels
        ' above.
        SaveIncident.Text = Application.Item(Session.Item("Language") & " Save Incident")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Clear Incident")
        DeleteIncident.Text = Application.Item(Session.Item("Language") & " Delete Incident")
        NoButton.Text = Application.Item(Session.Item("Language") & " No")
        YesButton.Text = Application.Item(Session.Item("Language") & " Yes")
        MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        StartNewIncident.Text = Application.Item(Session.Item("Language") & " Clear Incident")
        HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        ' LinkButton3 gets the "Start New Incident" caption.
        LinkButton3.Text = Application.Item(Session.Item("Language") & " Start New Incident")
        Logout.Text = Application.Item(Session.Item("Language") & " Logout")

    End Sub

    ''' <summary>
    ''' Hints are set only when the session language is exactly "English". For any other value, all
    ''' tooltips keep whatever they already had. With Option Strict Off, the session object is
    ''' compared to the string at run time.
    ''' </summary>
    Private Sub LoadToolTip()
        If (Session.Item("Language") = "English") Then
            ' The hints call the item a Request, even where the controls carry Incident names.
            IncidentID.ToolTip = "Current Request ID"
            IncidentIDLabel.ToolTip = "Current RequestID"
            PriorityLabel.ToolTip = "Please select a Priority"
            StatusLabel.ToolTip = "Please select a Status"
            SLA.ToolTip = "Please select an SLA for the Request"
            ProductLabel.ToolTip = "Please select the Tier 1"
            VersionLabel.ToolTip = "Please select the Tier 2"
            Platformlabel.ToolTip = "Please select the Tier 3"
            DatabaseLabel.ToolTip = "Please select the Tier 4"
            Summary.ToolTip = "Please enter the Summary of this Request. Be brief and to the point, more information can be added in the Worklog."
            Resolution.ToolTip = "Please enter the Resolution of this Request"
            AssignedToLabel.ToolTip = "Please select an Agent to assign to this Request"
            AssignedToGroup.ToolTip = "Please select a Group to assign to this Request"
            Submitter.ToolTip = "The person whom originally created the Request"
            DeleteIncident.ToolTip = "Click here to delete the current Request"
            StartNewIncident.ToolTip = "Click here to start a new Request"
            SaveIncident.ToolTip = "Click here to save the Request"
            Assign.ToolTip = "Please select the Group to Assign to this Request"
            YesButton.ToolTip = "Click here to confirm you want to delete the current Request"
            NoButton.ToolTip = "Click here to not delete the current Request"
            SummaryLabel.ToolTip = "Please enter an Request Summary"
            Assignmentlabel.ToolTip = "Information about whom is Assigned to the Request"
            Categorizationlabel.ToolTip = "Information about how the Request has been Categorized"
            IncidentDescriptionLabel.ToolTip = "Information describing this Request"
            Priority.ToolTip = "Please select a Priority"

        End If

    End Sub

End Class
