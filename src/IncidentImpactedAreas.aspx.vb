' Declares the server controls of an ASP.NET page derived from System.Web.UI.Page: buttons, link
' buttons, labels, drop-down lists, text boxes, a list box, a data grid and a literal. Each is a
' Protected WithEvents field that the page framework fills with the control whose ID matches its
' name. The fields are Nothing until the control tree is built. The constructor does no work.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports DataComponent

Partial Public Class IncidentImpactedAreas
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each field name must match a control ID in the markup exactly, so renaming only one side
    ''' breaks the link between field and control.
    ''' </summary>
    Protected WithEvents YesDeleteIncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents NoDeleteIncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.ListBox

    ''' <summary>
    ''' WithEvents is what lets a method bind to these controls' Click events with a Handles clause,
    ''' and each click arrives as a postback.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button

    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A DataGrid renders its rows only after a DataSource is assigned and DataBind is called.
    ''' </summary>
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
    ''' <summary>
    ''' A DropDownList such as this one, ImpactedAreaSite, Status, BusinessUnit, Organization or
    ''' Department keeps its items and selection across postbacks in view state, so rebinding it on
    ''' every request resets the user's choice.
    ''' </summary>
    Protected WithEvents Company As System.Web.UI.WebControls.DropDownList
    Protected WithEvents OrganizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ImpactedAreaSite As System.Web.UI.WebControls.DropDownList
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
    ''' <summary>
    ''' Each Button posts the page back and, unless its CausesValidation is turned off, runs the
    ''' page's validators before its Click handler.
    ''' </summary>
    Protected WithEvents SaveImpactedArea As System.Web.UI.WebControls.Button
    Protected WithEvents ClearImpactedArea As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteImpactedArea As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents CreateDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents BusinessUnit As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Organization As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Department As System.Web.UI.WebControls.DropDownList
    Protected WithEvents NewProblemRequest As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyProblemRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ResolutionButton As System.Web.UI.WebControls.Button
    Protected WithEvents IncidentConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents MyOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents NewIncidentRequests As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal writes its Text with no enclosing tag of its own.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As System.Web.UI.WebControls.Button

    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' ASP.NET needs this parameterless constructor to create the page, but controls are not yet
    ''' assigned here, so code that touches them belongs in Init or Load.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
