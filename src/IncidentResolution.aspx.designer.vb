Partial Public Class IncidentResolution
    Inherits System.Web.UI.Page

    Protected WithEvents IncidentButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents DurationLabel1 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents WorklogDate As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    Protected WithEvents WorklogLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents WorklogButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button

    Protected WithEvents DeleteWorklog As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button

    Protected WithEvents No As Global.System.Web.UI.WebControls.Button

    Protected WithEvents ClearWorklog As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Panel9 As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents CurrentIncidentID As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button

    Protected WithEvents ImpactedAreas As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Worklogs As Global.System.Web.UI.WebControls.Button

    Protected WithEvents AuditButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents AttachmentsButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents CreateDateLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents SubmitterLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents Submitter As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents CreateDate As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents ResolutionButton As Global.System.Web.UI.WebControls.Button

    Protected WithEvents IncidentConsole As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents MyProblemRequests As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ResolutionDateLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents ProblemDuration As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents WorkAroundLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents WorkAround As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents RootCauseLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents RootCause As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents ClosureSourceLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents ClosureSource As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents WorkaroundDeterminedLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents WorkAroundDate As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents KnownErrorCreatedLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents KnownErrorCreated As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents KnowledgebaseEntryLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents KnowledgebaseEntry As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents ResolutionDetailsLabel As Global.System.Web.UI.WebControls.Label

    Protected WithEvents ResolutionDescription As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents AddResolution As Global.System.Web.UI.WebControls.Button

    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Incident As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Priority1Incidents As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Approvals As Global.System.Web.UI.WebControls.Button

    Protected WithEvents SaveAndResolveIncident As Global.System.Web.UI.WebControls.Button

    Protected WithEvents SaveAndCloseIncident As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub
End Class
