Imports System
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports FreeTextBoxControls
Imports System.Web.HttpResponse
Imports System.Web.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

Partial Public Class Change
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field is bound at run time to the markup control whose ID matches its name, so a field
    ''' renamed without its ID stays Nothing. The declared type must also match that control's type,
    ''' or the page fails to compile. WithEvents lets handlers attach with Handles clauses, and
    ''' taking it off breaks every such clause.
    ''' </summary>
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Labels such as this render as plain text, not form fields, so the browser never sends their
    ''' text back; what they show is set by server code and kept across postbacks only by view
    ''' state.
    ''' </summary>
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each DropDownList here and below posts back only its selected value; its items return on a
    ''' postback from view state, so turning view state off on one means refilling its items on
    ''' every request before reading the selection.
    ''' </summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Product As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ProductLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Version As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Platform As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Platformlabel keeps its lowercase l, unlike the other label fields; when renaming it, change
    ''' the markup ID in the same step so the two stay matched.
    ''' </summary>
    Protected WithEvents Platformlabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Database As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DatabaseLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Duration and the other duration and date fields are TextBoxes, so their values reach server
    ''' code as strings; any arithmetic on them has to parse the text first and deal with blank or
    ''' malformed entries.
    ''' </summary>
    Protected WithEvents Duration As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ContactInformation As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SLA As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' ChangeID is a TextBox as well, so the identifier it holds is a string; code that needs it as
    ''' a number must convert it and handle text that does not parse.
    ''' </summary>
    Protected WithEvents ChangeID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ChangeRequestLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' LinkButton4 and LinkButton1 render as links that post back through client script, so unlike
    ''' the Button fields they do nothing in a browser with script turned off.
    ''' </summary>
    Protected WithEvents LinkButton4 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents PlannedDuration As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PlannedDurationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ActualEndDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualEndDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ActualStartDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualStartDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AcutalDatesLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PlannedEndDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PlannedEndDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PlannedDatesLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ActualDuration As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualDurationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PlannedStartDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PlannedStartDateLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These generic names stand as they are in the markup IDs. Renaming one here means renaming it
    ''' there as well.
    ''' </summary>
    Protected WithEvents Textbox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' LastModifiedBy, LastModifiedDate and CreateDate are TextBoxes, so a user can type into them
    ''' unless the markup makes them read-only; server code reading them on a postback gets whatever
    ''' text was posted.
    ''' </summary>
    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BusinessUnitLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SiteLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Implementor As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ImplementorLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImplementorGroup As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Urgency As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SequenceLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Sequence As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ChangeConsole As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Worklogs, Audit, AttachmentsButton and ImpactedAreas are Buttons, which submit the form and
    ''' run validation by default; their Click handlers run after Page_Load on the same request, so
    ''' anything Page_Load resets on postback is already reset when they run.
    ''' </summary>
    Protected WithEvents Worklogs As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreas As Global.System.Web.UI.WebControls.Button
    Protected WithEvents StatusReasonLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalPhaseLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ApprovalStatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StatusReason As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApprovalPhase As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ApprovalStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents OrganizationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DepartmentLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents UrgencyLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ImplementorGroupLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CreateDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CreateDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Finances As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewLN As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewFN As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Each View button has its own field, so each can carry its own Click handler through a
    ''' Handles clause; sharing one handler means listing several of these fields in a single
    ''' Handles clause.
    ''' </summary>
    Protected WithEvents ViewContactid As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewCity As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewAdd As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewDept As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewOrg As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewSite As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewBU As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewCompany As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewAssets As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewEmail As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewPhone As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' CreateTask and HelpLink, like ShowChangeSchedule below, are LinkButtons and so share the
    ''' client-script dependency noted for LinkButton4.
    ''' </summary>
    Protected WithEvents CreateTask As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' CompletionType is free text rather than a DropDownList, so unlike Status or Priority it is
    ''' not limited to a fixed set of values.
    ''' </summary>
    Protected WithEvents CompletionType As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DurationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ShowChangeSchedule As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' PrintChange is a Button, so clicking it posts the whole form back to the server before any
    ''' handler can act.
    ''' </summary>
    Protected WithEvents PrintChange As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' CrystalDecisions.Web is not imported above, so the viewer's type needs its full name here.
    ''' Only the Engine and Shared namespaces are imported.
    ''' </summary>
    Protected WithEvents CrystalReportViewer1 As Global.CrystalDecisions.Web.CrystalReportViewer
    ''' <summary>
    ''' Attributes is a Button field whose name matches the Attributes property found on web
    ''' controls, so inside this class the bare name means this button; the attribute collection of
    ''' any other control has to be reached through that control.
    ''' </summary>
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' ASP.NET builds the page from a class generated out of the markup that derives from this one,
    ''' and creates it through a public parameterless constructor. Adding parameters or narrowing
    ''' access would stop the page from being created.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
