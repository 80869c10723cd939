' Holds one field for each Web Forms control declared in the Asset page markup, so that code in
' other parts of this partial class can read and set them. The fields fall into TextBox,
' DropDownList, Label, Literal, Button and LinkButton controls. When the page's markup declares a
' control whose ID matches one of these names, ASP.NET assigns that control to the field before
' Page_Load runs. Event handlers bind through Handles clauses, which the WithEvents declarations
' make possible.
Partial Public Class Asset
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The field name must match the markup control ID exactly, or the field stays Nothing and the
    ''' first access throws a NullReferenceException. WithEvents is required for any Handles
    ''' AssetID.Event clause elsewhere in the class to compile, and reassigning the field moves
    ''' those handlers to the new instance.
    ''' </summary>
    Protected WithEvents AssetID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Posted selections are only applied if the list already holds the matching item when postback
    ''' data is loaded. If the items are rebuilt after that point, SelectedValue falls back to the
    ''' first item.
    ''' </summary>
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Priority As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PriorityLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssetName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Location As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Comment As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents BackupAssetIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DeployedDateLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A Button's Click event is raised on postback after Page_Load has run, so code in Load that
    ''' resets field values on every request overwrites what the user entered before the Click
    ''' handler reads it.
    ''' </summary>
    Protected WithEvents ClearButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SaveAsset As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAsset As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Being a TextBox, its Text comes back from the posted form on each request rather than from
    ''' server state. Any value stored here for later requests is whatever the browser submits.
    ''' </summary>
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AssetTrackingLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' TextBox.Text is always a String and the control does no date checking. An empty box gives an
    ''' empty string, not Nothing, so any code that converts this value must handle empty or
    ''' unparsable text.
    ''' </summary>
    Protected WithEvents ReceivedDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DeployedDate As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A LinkButton renders as a hyperlink that posts back through client script, so it raises
    ''' Click like a Button but does nothing when scripting is disabled in the browser.
    ''' </summary>
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Unlike the LinkButton fields, a Button renders as a submit input and posts the form without
    ''' client script.
    ''' </summary>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Components As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Financing As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Like the other DropDownList fields, SelectedValue is read from the item value and
    ''' SelectedItem.Text from the display text, and the two can differ for the same entry.
    ''' </summary>
    Protected WithEvents AssignedTo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssignedToLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents GeneralInformationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ViewAssigneeProfile As Global.System.Web.UI.WebControls.Button
    Protected WithEvents BackupAssetID As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TagNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TagNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SerialNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SerialNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PartNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ModelNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PartNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ModelNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Version As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DateInformationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SupplierNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SupportedLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Supported As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ReturnDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReturnDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DisposalDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AvailabilityDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AvailabilityDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Tier1Label As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Tier2Label As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Tier3Label As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Tier4Label As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Tier1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier3 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Tier4 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetCategorizationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssetAttachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SupplierProfile As Global.System.Web.UI.WebControls.Button
    Protected WithEvents MfgProfile As Global.System.Web.UI.WebControls.Button
    Protected WithEvents OwnershipTypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents OwnershipType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DisposalDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Assets As Global.System.Web.UI.WebControls.Button
    Protected WithEvents CompanyLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Company As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents BusinessUnitLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents BusinessUnit As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SiteLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents IdentificationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents OrganizationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DepartmentLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Organization As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Department As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ViewBusinessUnit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewCompany As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewSite As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewOrganization As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ViewDepartment As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AuditDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AuditDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ImpactLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Impact As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetSite As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents MfgName As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents SupplierName As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TypeLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ClassLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AssetType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssetClass As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents StatusReason As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ReasonLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SubmitLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedByLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SubmitDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Submitter As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents SystemInformationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MfgNameLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewAsset As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Attributes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Schedule As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AssetConsole As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal writes its Text into the response with no surrounding element. In its default mode
    ''' the text is not HTML-encoded, so any markup assigned here is rendered as markup.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' Raises Click on postback in the same way as the other LinkButton fields, after Page_Load.
    ''' </summary>
    Protected WithEvents SelectPreDefinedAsset As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Raises Click on postback after Page_Load, in the same way as SaveAsset.
    ''' </summary>
    Protected WithEvents SavePreDefinedAsset As Global.System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Licenses As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Explicit parameterless constructor, equivalent to the implicit default. The class that
    ''' ASP.NET generates from the page markup derives from this one and calls this constructor when
    ''' each request creates the page. Keep a parameterless constructor if others are ever added.
    ''' </summary>
    Public Sub New()
    End Sub

End Class 'Asset
