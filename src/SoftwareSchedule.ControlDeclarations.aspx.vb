' Declares the SoftwareSchedule page's server controls as protected fields: link buttons, buttons,
' a data grid, and the labels, drop-down lists and text boxes that hold a schedule's
' categorization, organization, dates, durations and system information. When the page framework
' builds the control tree, it assigns each field the control whose ID matches the field's name, so
' every field is Nothing before then. WithEvents lets methods of this class bind to these
' controls' events with Handles clauses. Because the class derives from Page, it runs through the
' standard page life cycle on each request.
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SoftwareSchedule
    Inherits System.Web.UI.Page

    'controls on the form
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' These Button controls post the form back on click. Associations, Components, Attributes,
    ''' Attachments, Finances, Audit and Schedule share one declaration style, so each is wired the
    ''' same way.
    ''' </summary>
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Components As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A DataGrid binds to a data source only when DataBind is called on it. The grid keeps its
    ''' rows across postbacks through view state and does not rebuild them on its own.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Yes and No are two separate buttons, each with its own Click event. A handler on one does
    ''' not see clicks on the other.
    ''' </summary>
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeMyProfile As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewComponent As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Schedule As System.Web.UI.WebControls.Button
    Protected WithEvents ScheduleTypeLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The selected entry of a DropDownList is read through SelectedValue or SelectedIndex.
    ''' SelectedIndex is -1 only when the list has no items.
    ''' </summary>
    Protected WithEvents ScheduleType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents FrequencyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Frequency As System.Web.UI.WebControls.DropDownList
    Protected WithEvents PeriodLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Tier1Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier2Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier3Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier4Label As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The four tier lists are independent controls. Any dependency between a tier and the one
    ''' above it has to be applied by code that repopulates the lower list.
    ''' </summary>
    Protected WithEvents Tier1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ClassLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduleClass As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' This field is named Type. Inside this class an unqualified Type resolves to this drop-down
    ''' list, so the System.Type class has to be written with its namespace.
    ''' </summary>
    Protected WithEvents Type As System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ScheduleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BusinessUnitLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SiteLabel As System.Web.UI.WebControls.Label
    Protected WithEvents OrganizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DepartmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents IdentificationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These drop-down lists sit beside the labels declared just above and follow the same
    ''' matching-ID rule.
    ''' </summary>
    Protected WithEvents Company As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BusinessUnit As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Organization As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Department As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignedTo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ScheduledStartDateLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The date and duration values are TextBox controls, so their Text is a plain String. It must
    ''' be parsed before it is compared or stored as a date or number, and an empty box gives an
    ''' empty string.
    ''' </summary>
    Protected WithEvents ScheduledStartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledEndDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualStartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualStartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledEndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualEndDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualEndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledDurationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualDurationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NameLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Like Type, this field is named Name. Inside this class an unqualified Name refers to this
    ''' text box.
    ''' </summary>
    Protected WithEvents Name As System.Web.UI.WebControls.TextBox
    Protected WithEvents Period As System.Web.UI.WebControls.TextBox
    Protected WithEvents CategorizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These text boxes hold a schedule's system information: DBID, submitter, submit date and
    ''' last-modified fields.
    ''' </summary>
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents SubmitDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledDatesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualDatesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SystemInformationLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' SaveSchedule, ClearSchedule and RemoveSchedule are buttons that post back. CreateNewSchedule
    ''' is a LinkButton, which posts back through a client-side script link.
    ''' </summary>
    Protected WithEvents SaveSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewSchedule As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ClearSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents TypeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduledDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduleSite As System.Web.UI.WebControls.DropDownList
    Protected WithEvents SoftwareConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SoftwareButton As System.Web.UI.WebControls.Button
    Protected WithEvents SoftwareScheduleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewSoftware As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal renders its Text with no enclosing HTML element.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The constructor is empty, and the base Page constructor runs implicitly. The control fields
    ''' are still Nothing at this point because they are assigned later, when the control tree is
    ''' built.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

End Class
