' Declares the server controls of a purchase order approval form as fields of the page class, such
' as approver, status, phase, rejection reason, deadline and comment inputs and the Approve and
' Reject buttons. The class holds no logic of its own; the fields tie the form's markup to code
' through control IDs and events.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class PurchaseOrderApprovals
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Adds nothing to the base Page constructor, so the page is still created with no arguments.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each field is Protected so the page class generated from the markup can assign the control
    ''' with the same ID, and WithEvents so Handles clauses can attach to its events.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents EasyAccessAdmin As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Whiteboard As System.Web.UI.WebControls.Button
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents ApprovedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents DecisionDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ApprovalDeadline As System.Web.UI.WebControls.TextBox
    Protected WithEvents ApprovalStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApprovalPhase As System.Web.UI.WebControls.DropDownList
    Protected WithEvents RejectionReason As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Reject As System.Web.UI.WebControls.Button
    Protected WithEvents Approve As System.Web.UI.WebControls.Button
    Protected WithEvents ApproverName As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApprovalGroup As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ActualApprover As System.Web.UI.WebControls.TextBox
    Protected WithEvents SLA As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SLALabel As System.Web.UI.WebControls.Label
    Protected WithEvents Comments As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

#End Region

End Class
