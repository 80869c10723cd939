' Declares the server controls of an approval-entry web page as protected fields of the page
' class. The controls cover navigation links, approval fields, action buttons and a result grid.
' Each field is declared WithEvents, so any method in the class can attach to a control's events
' with a Handles clause. ASP.NET assigns each field the control whose ID matches its name when the
' page is built, so renaming a field without renaming the markup ID leaves the field Nothing. No
' logic runs here: the designer initializer and the constructor are both empty.
Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports Biz.Utils
Imports ADODB

Partial Public Class RequisitionApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The Global prefix resolves the type from the root namespace, so a namespace or type named
    ''' System elsewhere in the project cannot change what these declarations bind to.
    ''' </summary>
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Linkbutton4 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents IncidentButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal renders its Text with no surrounding element, so whatever is assigned here appears
    ''' in the page exactly where the control sits.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents EasyAccessAdmin As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents WorklogLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Knowledgebasebutton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Whiteboard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The DataGrid shows rows only after a DataSource is set and DataBind is called, and nothing
    ''' in this class does either.
    ''' </summary>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovedBy As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DecisionDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalDeadline As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The approval choices are DropDownLists, so a value read from SelectedValue is always one of
    ''' the list items already bound to the control.
    ''' </summary>
    Protected WithEvents ApprovalStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApprovalPhase As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApprovalPhaseLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalStatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Sequence As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SequenceLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RejectionReasonLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RejectionReason As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Reject As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Approve As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ApproverName As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApproverNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalGroupLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DeleteApproval As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SaveApproval As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ClearApproval As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ActualApprover As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualApproverLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalInformationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SLA As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SLALabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Comments As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentsLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Despite their names, these two fields are CheckBox controls, so each one toggles on its own
    ''' and the control type does not make them exclusive.
    ''' </summary>
    Protected WithEvents IndividualApproverRadioButton As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents GroupApprovalRadioButton As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' A TextBox holds only a string, so any numeric identifier read from it must be parsed before
    ''' use.
    ''' </summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this empty constructor, and the page's
    ''' field controls are assigned after it runs, not inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub

#End Region

End Class
