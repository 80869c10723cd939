' Declares the server controls of an ASP.NET Web Forms page and hooks the page's Init event to
' call InitializeComponent. Each control is declared WithEvents so Handles clauses can bind to its
' events. Option Strict Off allows late binding and implicit narrowing conversions throughout the
' file.
Option Strict Off

Imports System.Data.Odbc
Imports Biz.AuditMgr
Imports Biz.NotificationMgr

Partial Class ProblemAssociations
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Protected so the page class compiled from the markup, which inherits from this one, can
    ''' assign each control whose ID matches a field name.
    ''' </summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociationDBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeleteCriteriaNo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeleteCriteriaYes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents GlobalCriteria As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents WorkLog As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Finances As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreasButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MyPendingApprovals As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyChangeRequests As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ProblemButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As Global.System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents NewProblemRequest As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal renders its text with no wrapping element, so any markup placed in it is emitted
    ''' as is.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Handles Me.Init runs this in the Init stage, before view state is restored and before Load,
    ''' so the setup is done before later page events fire.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
