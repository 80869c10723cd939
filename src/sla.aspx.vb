' Declares the server controls of an ASP.NET page as protected fields of a partial Page class.
' Page markup compiled to derive from this class binds its controls to these fields by matching
' IDs. Each field is WithEvents, so Handles clauses in any part of this partial class can attach
' to that control's events. The part shown here keeps no state or logic of its own beyond these
' references and an empty constructor.
Imports System.Data.OleDb 
Imports Utils
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Biz.util

Partial Public Class sla
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each field name must match a control ID in the markup exactly. A field with no matching ID
    ''' is never assigned and stays Nothing.
    ''' </summary>
    Protected WithEvents dbid As System.Web.UI.WebControls.TextBox
    Protected WithEvents EnabledLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Enabled As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents SLAInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CallDurationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents HolidaysLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Name As System.Web.UI.WebControls.TextBox
    Protected WithEvents StartTimeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StartTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents Holidays As System.Web.UI.WebControls.DropDownList
    Protected WithEvents StartCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StartCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents EndTimeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EndTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents DescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EndCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EndCriteria As System.Web.UI.WebControls.TextBox
    Protected WithEvents MeasurementLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Measurement As System.Web.UI.WebControls.TextBox
    Protected WithEvents MinutesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents EAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents AddHoliday As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteHoliday As System.Web.UI.WebControls.Button
    Protected WithEvents ClearSLAInfo As System.Web.UI.WebControls.Button
    Protected WithEvents SaveSLA As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteSLA As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Because it is WithEvents, grid events such as paging or item commands can be handled by
    ''' methods that name this field in a Handles clause.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents ProviderBusinessUnitLookup As System.Web.UI.WebControls.Button
    Protected WithEvents ProviderSiteLookup As System.Web.UI.WebControls.Button
    Protected WithEvents ProviderCompanyLookup As System.Web.UI.WebControls.Button
    Protected WithEvents BusinessUnitLookup As System.Web.UI.WebControls.Button
    Protected WithEvents ProviderContactLookup As System.Web.UI.WebControls.Button
    Protected WithEvents ProviderDepartmentLookup As System.Web.UI.WebControls.Button
    Protected WithEvents ProviderOrganizationLookup As System.Web.UI.WebControls.Button
    Protected WithEvents SLAConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal writes its Text without any enclosing element, so whatever markup the text holds
    ''' reaches the browser as written unless its Mode changes that.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HolidayLabel As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The runtime creates the page through this parameterless constructor. Control fields are not
    ''' yet assigned at this point, so code added here must not use them.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
