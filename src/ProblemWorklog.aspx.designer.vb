Option Strict On
Option Explicit On


Partial Public Class ProblemWorklog

    '''<summary>
    '''IncidentButton control.
    '''</summary>
    Protected WithEvents IncidentButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SearchButton control.
    '''</summary>
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''AddWorklog control.
    '''</summary>
    Protected WithEvents AddWorklog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''WorklogDuration control.
    '''</summary>
    Protected WithEvents WorklogDuration As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DurationLabel1 control.
    '''</summary>
    Protected WithEvents DurationLabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''WorklogDate control.
    '''</summary>
    Protected WithEvents WorklogDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''WorkLogDateLabel control.
    '''</summary>
    Protected WithEvents WorkLogDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CommentLabel control.
    '''</summary>
    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''WorklogEntry control.
    '''</summary>
    Protected WithEvents WorklogEntry As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''About control.
    '''</summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangeSettings control.
    '''</summary>
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangePassword control.
    '''</summary>
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Logout control.
    '''</summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''WorklogLabel control.
    '''</summary>
    Protected WithEvents WorklogLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MainConsole control.
    '''</summary>
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''WorklogButton control.
    '''</summary>
    Protected WithEvents WorklogButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Attachments control.
    '''</summary>
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Audit control.
    '''</summary>
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DataGrid1 control.
    '''</summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''NumFoundLabel control.
    '''</summary>
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PageLabel1 control.
    '''</summary>
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DeleteWorklog control.
    '''</summary>
    Protected WithEvents DeleteWorklog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Yes control.
    '''</summary>
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''No control.
    '''</summary>
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''WorklogID control.
    '''</summary>
    Protected WithEvents WorklogID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ClearWorklog control.
    '''</summary>
    Protected WithEvents ClearWorklog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel9 control.
    '''</summary>
    Protected WithEvents Panel9 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''CurrentIncidentID control.
    '''</summary>
    Protected WithEvents CurrentIncidentID As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Associations control.
    '''</summary>
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ImpactedAreas control.
    '''</summary>
    Protected WithEvents ImpactedAreas As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Worklogs control.
    '''</summary>
    Protected WithEvents Worklogs As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''AuditButton control.
    '''</summary>
    Protected WithEvents AuditButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''AttachmentsButton control.
    '''</summary>
    Protected WithEvents AttachmentsButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CreateDateLabel control.
    '''</summary>
    Protected WithEvents CreateDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SubmitterLabel control.
    '''</summary>
    Protected WithEvents SubmitterLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Submitter control.
    '''</summary>
    Protected WithEvents Submitter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedDateLabel control.
    '''</summary>
    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedByLabel control.
    '''</summary>
    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedDate control.
    '''</summary>
    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedBy control.
    '''</summary>
    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DBIDLabel control.
    '''</summary>
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CreateDate control.
    '''</summary>
    Protected WithEvents CreateDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Finances control.
    '''</summary>
    Protected WithEvents Finances As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ProblemButton control.
    '''</summary>
    Protected WithEvents ProblemButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ResolutionButton control.
    '''</summary>
    Protected WithEvents ResolutionButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''IncidentConsole control.
    '''</summary>
    Protected WithEvents IncidentConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''MyOpenIncidents control.
    '''</summary>
    Protected WithEvents MyOpenIncidents As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''MyProblemRequests control.
    '''</summary>
    Protected WithEvents MyProblemRequests As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''NewProblemRequest control.
    '''</summary>
    Protected WithEvents NewProblemRequest As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''HelpLink control.
    '''</summary>
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
End Class
