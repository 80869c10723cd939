' Declares the server controls of an ASP.NET page as WithEvents fields and hooks the page's Init
' event to an empty designer initializer, so this part of the class holds no logic of its own.
' Because the class is Partial and inherits Page, fields whose names match control IDs in the page
' markup are set by the ASP.NET runtime when the page is built. Any other part of the class can
' then attach handlers to these controls with Handles clauses. Init runs InitializeComponent
' before Load, so code added to InitializeComponent would take effect ahead of the page's load
' logic.
Partial Class ProblemImpactedAreas
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' WithEvents lets methods elsewhere in the class handle these controls' events through Handles
    ''' clauses, and removing it makes those clauses fail to compile. A field whose name differs
    ''' from every control ID in the markup stays Nothing at runtime, so renaming one side means
    ''' renaming the other.
    ''' </summary>
    Protected WithEvents NewProblemRequest As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyProblemRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents YesDeleteIncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoDeleteIncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.ListBox
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ProblemConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentsButton As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreasLabel As System.Web.UI.WebControls.Label
    Protected WithEvents IdentificationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BusinessUnitLabel As System.Web.UI.WebControls.Label
    Protected WithEvents OrganizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SiteLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DepartmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents CreateDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents SaveImpactedArea As System.Web.UI.WebControls.Button
    Protected WithEvents ClearImpactedArea As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteImpactedArea As System.Web.UI.WebControls.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Handles Me.Init runs this once per request on the page's Init event, before Load and before
    ''' any control events are raised.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this empty parameterless constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    End Sub

End Class
