' Declares an ASP.NET page class whose body consists only of control fields and an empty
' constructor. ASP.NET assigns each Protected field to the control in the page markup whose ID
' matches its name, so that field names must stay in step with those IDs. Declaring them
' WithEvents lets event handlers attach through Handles clauses.
Partial Public Class ChangeWorklog
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Empty constructor; the DebuggerNonUserCode attribute makes the debugger step over it and
    ''' treat it as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' A WithEvents field re-binds its handlers whenever the field is assigned, so a Handles clause
    ''' on IncidentButton.Click follows whichever control instance the page framework stores here.
    ''' </summary>
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents AddWorklog As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TextBox.Text is always a String, and it is empty when the user leaves the box blank, so any
    ''' numeric or date use of this value needs parsing that tolerates empty or malformed input.
    ''' </summary>
    Protected WithEvents WorklogDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents DurationLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkLogDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents WorklogLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' DataGrid renders rows only after its DataSource is set and DataBind is called; its paging
    ''' and item events are raised through this WithEvents field.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holding an identifier in a TextBox means it round-trips as text through the form post and
    ''' view state, not as a typed number.
    ''' </summary>
    Protected WithEvents WorklogID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ClearWorklog As System.Web.UI.WebControls.Button
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    Protected WithEvents CurrentIncidentID As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeButton As System.Web.UI.WebControls.Button
    Protected WithEvents ApprovalsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents TasksButton As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents AuditButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As System.Web.UI.WebControls.Button
    Protected WithEvents NewChangeRequest As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyPendingApprovals As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyChangeRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A Literal writes its Text into the page with no wrapping tag, so any markup it holds is
    ''' emitted as is unless its Mode is changed to encode it.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Attributes here is a Button field named after the page markup ID and is unrelated to the
    ''' WebControl.Attributes collection of the same name.
    ''' </summary>
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

End Class
