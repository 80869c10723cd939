#Region " File Description "
'------------------------------------------------------------------------------------------
' Name AssetSchedule.aspx.vb
' 
' Description AssetSchedule Screen. This screen maintains the 
'             AssetSchedule data.
' References/Usage
'   global.asax
'   AssetSchedule.aspx
'------------------------------------------------------------------------------------------
#End Region

#Region " Option Statements "
Option Strict On
#End Region

#Region " Imports "
Imports System.Web.UI
Imports System.Web.UI.WebControls
#End Region

Partial Public Class AssetSchedule
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Only runs the base Page constructor; the empty InitializeComponent below is not called from
    ''' here, so every control field is still Nothing when construction ends and is filled in later
    ''' by the page framework.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each Protected WithEvents field is bound to the control in the markup whose ID matches the
    ''' field name, so a field and its markup ID must be renamed together; a mismatch leaves the
    ''' field Nothing and any code touching it throws a NullReferenceException. WithEvents lets
    ''' handlers in this class attach through Handles clauses, and Protected lets the page class
    ''' generated from the markup, which derives from this one, assign them.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Components As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents AssetButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' A DataGrid renders as an HTML table and raises its own paging and item events, which reach
    ''' this class only through Handles DataGrid1 clauses.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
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
    Protected WithEvents CreateNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeMyProfile As System.Web.UI.WebControls.LinkButton
    Protected WithEvents CreateNewComponent As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Schedule As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' From here on most inputs have a Label with the same stem, such as ScheduleType and
    ''' ScheduleTypeLabel; nothing in this class links the two, so the pairing is by name only.
    ''' </summary>
    Protected WithEvents AssetScheduleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduleTypeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduleType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents FrequencyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Frequency As System.Web.UI.WebControls.DropDownList
    Protected WithEvents PeriodLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The four tier labels and the four Tier dropdowns that follow are separate fields, so another
    ''' tier needs both a new Label and a new DropDownList here and in the markup.
    ''' </summary>
    Protected WithEvents Tier1Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier2Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier3Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier4Label As System.Web.UI.WebControls.Label
    Protected WithEvents Tier1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ClassLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduleClass As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' A field named Type hides System.Type inside this class, so code here that needs the
    ''' framework type must write System.Type in full.
    ''' </summary>
    Protected WithEvents Type As System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ScheduleLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Labels and inputs in this block do not match one to one: SiteLabel has no Site dropdown and
    ''' IdentificationLabel has no input of its own; the site choice is the ScheduleSite field
    ''' further down.
    ''' </summary>
    Protected WithEvents CompanyLabel As System.Web.UI.WebControls.Label
    Protected WithEvents BusinessUnitLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SiteLabel As System.Web.UI.WebControls.Label
    Protected WithEvents OrganizationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DepartmentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents IdentificationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssignedToLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Company As System.Web.UI.WebControls.DropDownList
    Protected WithEvents BusinessUnit As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Organization As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Department As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignedTo As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Dates are TextBox controls, so their values arrive as plain strings that must be parsed; the
    ''' declaration order differs from the label order, which has no effect since binding is by ID.
    ''' </summary>
    Protected WithEvents ScheduledStartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduledStartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledEndDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualStartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualStartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledEndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualEndDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualEndDate As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The matching ScheduledDuration and ActualDuration fields further down are TextBoxes as well,
    ''' so durations also arrive as text.
    ''' </summary>
    Protected WithEvents ScheduledDurationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualDurationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NameLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Name As System.Web.UI.WebControls.TextBox
    Protected WithEvents Period As System.Web.UI.WebControls.TextBox
    Protected WithEvents CategorizationLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' DBID, Submitter and the date fields below are TextBoxes, so the user can edit them unless
    ''' the markup sets ReadOnly or Enabled.
    ''' </summary>
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents SubmitDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduledDatesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ActualDatesLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SystemInformationLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Buttons post back directly, while LinkButtons such as CreateNewSchedule post back through a
    ''' script link; both raise Click on the server.
    ''' </summary>
    Protected WithEvents SaveSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents CreateNewSchedule As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ClearSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveSchedule As System.Web.UI.WebControls.Button
    Protected WithEvents TypeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ScheduledDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents ActualDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents ScheduleSite As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal writes its text with no surrounding element, unlike the Label fields, which render
    ''' inside a span.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Licenses As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
#End Region

End Class
