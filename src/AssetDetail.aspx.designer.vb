Partial Public Class AssetDetail
    Inherits System.Web.UI.Page

    '''<summary>
    '''ComponentID control.
    '''</summary>
    Protected WithEvents ComponentID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ComponentIDLabel control.
    '''</summary>
    Protected WithEvents ComponentIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Status control.
    '''</summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''StatusLabel control.
    '''</summary>
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PartNumber control.
    '''</summary>
    Protected WithEvents PartNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PartNumberLabel control.
    '''</summary>
    Protected WithEvents PartNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SerialNumber control.
    '''</summary>
    Protected WithEvents SerialNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SerialNumberLabel control.
    '''</summary>
    Protected WithEvents SerialNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Model control.
    '''</summary>
    Protected WithEvents Model As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ModelLabel control.
    '''</summary>
    Protected WithEvents ModelLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Version control.
    '''</summary>
    Protected WithEvents Version As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''VersionLabel control.
    '''</summary>
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Comment control.
    '''</summary>
    Protected WithEvents Comment As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CommentLabel control.
    '''</summary>
    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ReceivedDateLabel control.
    '''</summary>
    Protected WithEvents ReceivedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DeployedDateLabel control.
    '''</summary>
    Protected WithEvents DeployedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ClearButton control.
    '''</summary>
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SaveComponent control.
    '''</summary>
    Protected WithEvents SaveComponent As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DeleteComponent control.
    '''</summary>
    Protected WithEvents DeleteComponent As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DBID control.
    '''</summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DBIDLabel control.
    '''</summary>
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Form1 control.
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Yes control.
    '''</summary>
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''No control.
    '''</summary>
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ReceivedDate control.
    '''</summary>
    Protected WithEvents ReceivedDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DeployedDate control.
    '''</summary>
    Protected WithEvents DeployedDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''About control.
    '''</summary>
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''SiteFeedback control.
    '''</summary>
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton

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
    '''Associations control.
    '''</summary>
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Panel2 control.
    '''</summary>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''ComponentName control.
    '''</summary>
    Protected WithEvents ComponentName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ComponentNameLabel control.
    '''</summary>
    Protected WithEvents ComponentNameLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Location control.
    '''</summary>
    Protected WithEvents Location As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LocationLabel control.
    '''</summary>
    Protected WithEvents LocationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GeneralInformationLabel control.
    '''</summary>
    Protected WithEvents GeneralInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SupplierNameLabel control.
    '''</summary>
    Protected WithEvents SupplierNameLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SupportedLabel control.
    '''</summary>
    Protected WithEvents SupportedLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Supported control.
    '''</summary>
    Protected WithEvents Supported As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ReturnDate control.
    '''</summary>
    Protected WithEvents ReturnDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ReturnDateLabel control.
    '''</summary>
    Protected WithEvents ReturnDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AvailabilityDateLabel control.
    '''</summary>
    Protected WithEvents AvailabilityDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''OwnershipLabel control.
    '''</summary>
    Protected WithEvents OwnershipLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''OwnershipType control.
    '''</summary>
    Protected WithEvents OwnershipType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''AvailabilityDate control.
    '''</summary>
    Protected WithEvents AvailabilityDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DateInformationLabel control.
    '''</summary>
    Protected WithEvents DateInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DisposalDateLabel control.
    '''</summary>
    Protected WithEvents DisposalDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MfgProfile control.
    '''</summary>
    Protected WithEvents MfgProfile As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SupplierProfile control.
    '''</summary>
    Protected WithEvents SupplierProfile As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Tier1Label control.
    '''</summary>
    Protected WithEvents Tier1Label As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier2Label control.
    '''</summary>
    Protected WithEvents Tier2Label As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier3Label control.
    '''</summary>
    Protected WithEvents Tier3Label As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier4Label control.
    '''</summary>
    Protected WithEvents Tier4Label As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tier1 control.
    '''</summary>
    Protected WithEvents Tier1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Tier2 control.
    '''</summary>
    Protected WithEvents Tier2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Tier3 control.
    '''</summary>
    Protected WithEvents Tier3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Tier4 control.
    '''</summary>
    Protected WithEvents Tier4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ComponentCategorizationLabel control.
    '''</summary>
    Protected WithEvents ComponentCategorizationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TextBox1 control.
    '''</summary>
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Attachments control.
    '''</summary>
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''StatusReasonLabel control.
    '''</summary>
    Protected WithEvents StatusReasonLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''StatusReason control.
    '''</summary>
    Protected WithEvents StatusReason As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PriorityLabel control.
    '''</summary>
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Priority control.
    '''</summary>
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ImpactLabel control.
    '''</summary>
    Protected WithEvents ImpactLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AssetIDLabel control.
    '''</summary>
    Protected WithEvents AssetIDLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AssetID control.
    '''</summary>
    Protected WithEvents AssetID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Impact control.
    '''</summary>
    Protected WithEvents Impact As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TagNumberLabel control.
    '''</summary>
    Protected WithEvents TagNumberLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ClassLabel control.
    '''</summary>
    Protected WithEvents ClassLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TypeLabel control.
    '''</summary>
    Protected WithEvents TypeLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ComponentClass control.
    '''</summary>
    Protected WithEvents ComponentClass As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Type control.
    '''</summary>
    Protected WithEvents Type As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''AuditDateLabel control.
    '''</summary>
    Protected WithEvents AuditDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AuditDate control.
    '''</summary>
    Protected WithEvents AuditDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''IdentificationLabel control.
    '''</summary>
    Protected WithEvents IdentificationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Companylabel control.
    '''</summary>
    Protected WithEvents Companylabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Company control.
    '''</summary>
    Protected WithEvents Company As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''BusinessUnitLabel control.
    '''</summary>
    Protected WithEvents BusinessUnitLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SiteLabel control.
    '''</summary>
    Protected WithEvents SiteLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''BusinessUnit control.
    '''</summary>
    Protected WithEvents BusinessUnit As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ComponentSite control.
    '''</summary>
    Protected WithEvents ComponentSite As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''OrganizationLabel control.
    '''</summary>
    Protected WithEvents OrganizationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DepartmentLabel control.
    '''</summary>
    Protected WithEvents DepartmentLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AssignedToLabel control.
    '''</summary>
    Protected WithEvents AssignedToLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Organization control.
    '''</summary>
    Protected WithEvents Organization As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Department control.
    '''</summary>
    Protected WithEvents Department As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''AssignedTo control.
    '''</summary>
    Protected WithEvents AssignedTo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SystemInformationLabel control.
    '''</summary>
    Protected WithEvents SystemInformationLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SubmitterLabel control.
    '''</summary>
    Protected WithEvents SubmitterLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Submitter control.
    '''</summary>
    Protected WithEvents Submitter As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SubmitDateLabel control.
    '''</summary>
    Protected WithEvents SubmitDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SubmitDate control.
    '''</summary>
    Protected WithEvents SubmitDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedByLabel control.
    '''</summary>
    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedBy control.
    '''</summary>
    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastModifiedDateLabel control.
    '''</summary>
    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LastModifiedDate control.
    '''</summary>
    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DisposalDate control.
    '''</summary>
    Protected WithEvents DisposalDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TagNumber control.
    '''</summary>
    Protected WithEvents TagNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ViewAssignedTo control.
    '''</summary>
    Protected WithEvents ViewAssignedTo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ViewDepartment control.
    '''</summary>
    Protected WithEvents ViewDepartment As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ViewOrganization control.
    '''</summary>
    Protected WithEvents ViewOrganization As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ViewSite control.
    '''</summary>
    Protected WithEvents ViewSite As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ViewBusinessUnit control.
    '''</summary>
    Protected WithEvents ViewBusinessUnit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ViewCompany control.
    '''</summary>
    Protected WithEvents ViewCompany As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MfgName control.
    '''</summary>
    Protected WithEvents MfgName As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SupplierName control.
    '''</summary>
    Protected WithEvents SupplierName As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''MfgNameLabel control.
    '''</summary>
    Protected WithEvents MfgNameLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Asset control.
    '''</summary>
    Protected WithEvents Asset As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Component control.
    '''</summary>
    Protected WithEvents Component As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Attributes control.
    '''</summary>
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Finances control.
    '''</summary>
    Protected WithEvents Finances As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Audit control.
    '''</summary>
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CreateNewAsset control.
    '''</summary>
    Protected WithEvents CreateNewAsset As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''CreateNewComponent control.
    '''</summary>
    Protected WithEvents CreateNewComponent As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ComponentsLabel control.
    '''</summary>
    Protected WithEvents ComponentsLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ComponentButton control.
    '''</summary>
    Protected WithEvents ComponentButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''AssetConsole control.
    '''</summary>
    Protected WithEvents AssetConsole As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''SavePreDefined control.
    '''</summary>
    Protected WithEvents SavePreDefined As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SelectPreDefined control.
    '''</summary>
    Protected WithEvents SelectPreDefined As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''HelpLink control.
    '''</summary>
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''SearchButton control.
    '''</summary>
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
    End Sub
End Class
