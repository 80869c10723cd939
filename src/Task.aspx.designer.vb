Option Strict On
Option Explicit On


Partial Public Class Task
    Inherits System.Web.UI.Page

    Public Sub New()
    End Sub

    '''<summary>
    '''SummaryLabel control.
    '''</summary>
    Protected WithEvents SummaryLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Priority control.
    '''</summary>
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PriorityLabel control.
    '''</summary>
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Status control.
    '''</summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Product control.
    '''</summary>
    Protected WithEvents Product As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ProductLabel control.
    '''</summary>
    Protected WithEvents ProductLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Version control.
    '''</summary>
    Protected WithEvents Version As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''VersionLabel control.
    '''</summary>
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Platform control.
    '''</summary>
    Protected WithEvents Platform As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Platformlabel control.
    '''</summary>
    Protected WithEvents Platformlabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Database control.
    '''</summary>
    Protected WithEvents Database As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DatabaseLabel control.
    '''</summary>
    Protected WithEvents DatabaseLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Duration control.
    '''</summary>
    Protected WithEvents Duration As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ContactInformation control.
    '''</summary>
    Protected WithEvents ContactInformation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Categorizationlabel control.
    '''</summary>
    Protected WithEvents Categorizationlabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Summary control.
    '''</summary>
    Protected WithEvents Summary As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ContactID control.
    '''</summary>
    Protected WithEvents ContactID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''FirstNameLabel control.
    '''</summary>
    Protected WithEvents FirstNameLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FirstName control.
    '''</summary>
    Protected WithEvents FirstName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CompanyLabel control.
    '''</summary>
    Protected WithEvents CompanyLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CompanyDropDownList control.
    '''</summary>
    Protected WithEvents CompanyDropDownList As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''LastNameLabel control.
    '''</summary>
    Protected WithEvents LastNameLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastName control.
    '''</summary>
    Protected WithEvents LastName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AddressLabel control.
    '''</summary>
    Protected WithEvents AddressLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Address control.
    '''</summary>
    Protected WithEvents Address As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PhoneLabel control.
    '''</summary>
    Protected WithEvents PhoneLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Phone control.
    '''</summary>
    Protected WithEvents Phone As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CityLabel control.
    '''</summary>
    Protected WithEvents CityLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''City control.
    '''</summary>
    Protected WithEvents City As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''EMailLabel control.
    '''</summary>
    Protected WithEvents EMailLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''EMail control.
    '''</summary>
    Protected WithEvents EMail As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''State control.
    '''</summary>
    Protected WithEvents State As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ZipLabel control.
    '''</summary>
    Protected WithEvents ZipLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Zip control.
    '''</summary>
    Protected WithEvents Zip As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''StateLabel control.
    '''</summary>
    Protected WithEvents StateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''YesDeleteIncidentButton control.
    '''</summary>
    Protected WithEvents YesDeleteIncidentButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''NoDeleteIncidentButton control.
    '''</summary>
    Protected WithEvents NoDeleteIncidentButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ContactIDLabel control.
    '''</summary>
    Protected WithEvents ContactIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Assignmentlabel control.
    '''</summary>
    Protected WithEvents Assignmentlabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SearchButton control.
    '''</summary>
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Attachments control.
    '''</summary>
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.ListBox

    '''<summary>
    '''AssetDropDownList control.
    '''</summary>
    Protected WithEvents AssetDropDownList As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''AssetsDropDownListLabel control.
    '''</summary>
    Protected WithEvents AssetsDropDownListLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''About control.
    '''</summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''SiteFeedback control.
    '''</summary>
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LinkButton3 control.
    '''</summary>
    Protected WithEvents LinkButton3 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LinkButton2 control.
    '''</summary>
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LinkButton1 control.
    '''</summary>
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''FrequentlyAsked control.
    '''</summary>
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangeSettings control.
    '''</summary>
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangePassword control.
    '''</summary>
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Logout control.
    '''</summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MainConsole control.
    '''</summary>
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ChangeDescriptionLabel control.
    '''</summary>
    Protected WithEvents ChangeDescriptionLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RiskLabel control.
    '''</summary>
    Protected WithEvents RiskLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Risk control.
    '''</summary>
    Protected WithEvents Risk As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ImpactLabel control.
    '''</summary>
    Protected WithEvents ImpactLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Impact control.
    '''</summary>
    Protected WithEvents Impact As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CompletionDateLabel control.
    '''</summary>
    Protected WithEvents CompletionDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CompletionDate control.
    '''</summary>
    Protected WithEvents CompletionDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CompletionTypeLabel control.
    '''</summary>
    Protected WithEvents CompletionTypeLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CompletionType control.
    '''</summary>
    Protected WithEvents CompletionType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ClassificationLabel control.
    '''</summary>
    Protected WithEvents ClassificationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CompletionLabel control.
    '''</summary>
    Protected WithEvents CompletionLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Associations control.
    '''</summary>
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DBID control.
    '''</summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TaskIDLabel control.
    '''</summary>
    Protected WithEvents TaskIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''StartNewTask control.
    '''</summary>
    Protected WithEvents StartNewTask As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TaskLabel control.
    '''</summary>
    Protected WithEvents TaskLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImplementorGroupLabel control.
    '''</summary>
    Protected WithEvents ImplementorGroupLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImplementorGroup control.
    '''</summary>
    Protected WithEvents ImplementorGroup As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ImplementorLabel control.
    '''</summary>
    Protected WithEvents ImplementorLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Implementor control.
    '''</summary>
    Protected WithEvents Implementor As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TaskStatusLabel control.
    '''</summary>
    Protected WithEvents TaskStatusLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImplementorManagerLabel control.
    '''</summary>
    Protected WithEvents ImplementorManagerLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImplementorManager control.
    '''</summary>
    Protected WithEvents ImplementorManager As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ChangeRequestIDLabel control.
    '''</summary>
    Protected WithEvents ChangeRequestIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SequenceLabel control.
    '''</summary>
    Protected WithEvents SequenceLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SaveTask control.
    '''</summary>
    Protected WithEvents SaveTask As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CurrentTasklabel control.
    '''</summary>
    Protected WithEvents CurrentTasklabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''YesDeleteTaskButton control.
    '''</summary>
    Protected WithEvents YesDeleteTaskButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''NoDeleteTaskButton control.
    '''</summary>
    Protected WithEvents NoDeleteTaskButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DeleteTask control.
    '''</summary>
    Protected WithEvents DeleteTask As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ChangeConsole control.
    '''</summary>
    Protected WithEvents ChangeConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''TaskButton control.
    '''</summary>
    Protected WithEvents TaskButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Audit control.
    '''</summary>
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ChangeButton control.
    '''</summary>
    Protected WithEvents ChangeButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Worklog control.
    '''</summary>
    Protected WithEvents Worklog As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''AttachmentsButton control.
    '''</summary>
    Protected WithEvents AttachmentsButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SystemInformationLabel control.
    '''</summary>
    Protected WithEvents SystemInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CreateDateLabel control.
    '''</summary>
    Protected WithEvents CreateDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CreateDate control.
    '''</summary>
    Protected WithEvents CreateDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SubmitterLabel control.
    '''</summary>
    Protected WithEvents SubmitterLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Submitter control.
    '''</summary>
    Protected WithEvents Submitter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedDateLabel control.
    '''</summary>
    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedDate control.
    '''</summary>
    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedByLabel control.
    '''</summary>
    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedBy control.
    '''</summary>
    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BusinessUnitLabel control.
    '''</summary>
    Protected WithEvents BusinessUnitLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''BusinessUnit control.
    '''</summary>
    Protected WithEvents BusinessUnit As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SiteLabel control.
    '''</summary>
    Protected WithEvents SiteLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TaskSite control.
    '''</summary>
    Protected WithEvents TaskSite As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DepartmentLabel control.
    '''</summary>
    Protected WithEvents DepartmentLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Department control.
    '''</summary>
    Protected WithEvents Department As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''OrganizationLabel control.
    '''</summary>
    Protected WithEvents OrganizationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Organization control.
    '''</summary>
    Protected WithEvents Organization As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Button2 control.
    '''</summary>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button3 control.
    '''</summary>
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button4 control.
    '''</summary>
    Protected WithEvents Button4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button5 control.
    '''</summary>
    Protected WithEvents Button5 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button6 control.
    '''</summary>
    Protected WithEvents Button6 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button7 control.
    '''</summary>
    Protected WithEvents Button7 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button8 control.
    '''</summary>
    Protected WithEvents Button8 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button9 control.
    '''</summary>
    Protected WithEvents Button9 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button10 control.
    '''</summary>
    Protected WithEvents Button10 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button11 control.
    '''</summary>
    Protected WithEvents Button11 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button12 control.
    '''</summary>
    Protected WithEvents Button12 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button13 control.
    '''</summary>
    Protected WithEvents Button13 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button14 control.
    '''</summary>
    Protected WithEvents Button14 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''StatusReasonLabel control.
    '''</summary>
    Protected WithEvents StatusReasonLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TaskRequests control.
    '''</summary>
    Protected WithEvents TaskRequests As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Sequence control.
    '''</summary>
    Protected WithEvents Sequence As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''StartDate control.
    '''</summary>
    Protected WithEvents StartDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''StartDateLabel control.
    '''</summary>
    Protected WithEvents StartDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ChangeRequestID control.
    '''</summary>
    Protected WithEvents ChangeRequestID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''StatusReason control.
    '''</summary>
    Protected WithEvents StatusReason As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''SLA control.
    '''</summary>
    Protected WithEvents SLA As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SLALabel control.
    '''</summary>
    Protected WithEvents SLALabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HelpLink control.
    '''</summary>
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''DurationLabel control.
    '''</summary>
    Protected WithEvents DurationLabel As Global.System.Web.UI.WebControls.Label
End Class
