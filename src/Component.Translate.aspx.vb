Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.ComponentModel
Imports Microsoft.Reporting
Imports Microsoft.Reporting.WebForms



Partial Public Class c
 Inherits System.Web.UI.Page

 ''' <summary>
 ''' Captions come from Application state, keyed by the session's language, a space, then the
 ''' English phrase. For example, a language of "French" reads the key "French Search".
 ''' </summary>
 Private Sub Translate()
  ' Session("Language") is read again on every line. When it is Nothing, the & operator treats it
  ' as an empty string, so this key becomes " Search", with only the leading space.
  SearchButton.Text = Application.Item(Session("Language") & " Search")
  ' Application.Item returns Nothing for a key that was never stored. The caption then goes blank,
  ' and no error is raised, so a missing translation shows up only as empty text on the page.
  Asset.Text = Application.Item(Session("Language") & " Asset")
  Attributes.Text = Application.Item(Session("Language") & " Attributes")
  Finances.Text = Application.Item(Session("Language") & " Finances")
  Attachments.Text = Application.Item(Session("Language") & " Attachments")
  Associations.Text = Application.Item(Session("Language") & " Associations")
  Audit.Text = Application.Item(Session("Language") & " Audit")
  ' The key is the singular " Component" even though the control is ComponentsLabel.
  ComponentsLabel.Text = Application.Item(Session("Language") & " Component")
  ' Each caption is looked up on its own. A language with some entries missing still fills the
  ' labels it has.
  ComponentIDLabel.Text = Application.Item(Session("Language") & " Component ID")
  StatusLabel.Text = Application.Item(Session("Language") & " Status")
  StatusReasonLabel.Text = Application.Item(Session("Language") & " Status Reason")
  ComponentNameLabel.Text = Application.Item(Session("Language") & " Component Name")
  PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
  ClearButton.Text = Application.Item(Session("Language") & " Clear")
  CommentLabel.Text = Application.Item(Session("Language") & " Comment")
  ' This key is " AssetID" with no space between the words. It must match the stored entry
  ' exactly, not the spelling of the other labels.
  AssetIDLabel.Text = Application.Item(Session("Language") & " AssetID")
  ' Section headings such as General Information use the same key scheme as the field labels
  ' beside them.
  GeneralInformationLabel.Text = Application.Item(Session("Language") & " General Information")
  TagNumberLabel.Text = Application.Item(Session("Language") & " Tag Number")
  ModelLabel.Text = Application.Item(Session("Language") & " Model")
  ImpactLabel.Text = Application.Item(Session("Language") & " Impact")
  SerialNumberLabel.Text = Application.Item(Session("Language") & " Serial Number")
  PartNumberLabel.Text = Application.Item(Session("Language") & " Part Number")
  ClassLabel.Text = Application.Item(Session("Language") & " Class")
  TypeLabel.Text = Application.Item(Session("Language") & " Type")
  MfgNameLabel.Text = Application.Item(Session("Language") & " Mfg Name")
  SupplierNameLabel.Text = Application.Item(Session("Language") & " Supplier Name")
  VersionLabel.Text = Application.Item(Session("Language") & " Version")
  SupportedLabel.Text = Application.Item(Session("Language") & " Supported")
  ' The key adds " Type", which the control name does not have.
  OwnershipLabel.Text = Application.Item(Session("Language") & " Ownership Type")
  LocationLabel.Text = Application.Item(Session("Language") & " Location")
  ComponentCategorizationLabel.Text = Application.Item(Session("Language") & " Component Categorization")
  IdentificationLabel.Text = Application.Item(Session("Language") & " Identification")
  DateInformationLabel.Text = Application.Item(Session("Language") & " Date Information")
  ' The keys put a space between "Tier" and the digit, as in " Tier 1", but the control names have
  ' no space.
  Tier1Label.Text = Application.Item(Session("Language") & " Tier 1")
  Tier2Label.Text = Application.Item(Session("Language") & " Tier 2")
  Tier3Label.Text = Application.Item(Session("Language") & " Tier 3")
  Tier4Label.Text = Application.Item(Session("Language") & " Tier 4")
  ' Visual Basic names are not case-sensitive, so Companylabel binds to the page field whatever
  ' casing that field was declared with.
  Companylabel.Text = Application.Item(Session("Language") & " Company")
  BusinessUnitLabel.Text = Application.Item(Session("Language") & " Business Unit")
  SiteLabel.Text = Application.Item(Session("Language") & " Site")
  OrganizationLabel.Text = Application.Item(Session("Language") & " Organization")
  DepartmentLabel.Text = Application.Item(Session("Language") & " Department")
  AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
  ReceivedDateLabel.Text = Application.Item(Session("Language") & " Received Date")
  DeployedDateLabel.Text = Application.Item(Session("Language") & " Deployed Date")
  ReturnDateLabel.Text = Application.Item(Session("Language") & " Return Date")
  DisposalDateLabel.Text = Application.Item(Session("Language") & " Disposal Date")
  AuditDateLabel.Text = Application.Item(Session("Language") & " Audit Date")
  ' Save and Delete read the bare verbs " Save" and " Delete", not keys that mention the
  ' component.
  SaveComponent.Text = Application.Item(Session("Language") & " Save")
  DeleteComponent.Text = Application.Item(Session("Language") & " Delete")
  ' The Yes and No controls take their captions from the single-word keys " Yes" and " No".
  Yes.Text = Application.Item(Session("Language") & " Yes")
  No.Text = Application.Item(Session("Language") & " No")
  CreateNewComponent.Text = Application.Item(Session("Language") & " Create New Component")
  MainConsole.Text = Application.Item(Session("Language") & " Main Console")
  AssetConsole.Text = Application.Item(Session("Language") & " Asset Console")
  HelpLink.Text = Application.Item(Session("Language") & " Help")
  ' ChangeSettings reads " Change My Profile". The key wording follows the caption, not the
  ' control name.
  ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
  ' Me. makes this the page's own field, because the imported System.Web.UI.WebControls namespace
  ' also has a type named ChangePassword.
  Me.ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
  CreateNewAsset.Text = Application.Item(Session("Language") & " Create New Asset")
  Logout.Text = Application.Item(Session("Language") & " Logout")
  ' The key uses the hyphenated "Pre-Defined". The key on the last line uses "Predefined", so
  ' the two are separate entries.
  SavePreDefined.Text = Application.Item(Session("Language") & " Save as Pre-Defined")
  ' AvailabilityDate has no Label suffix, yet its key " Availability Date" follows the same
  ' spaced-phrase pattern as the other date labels.
  AvailabilityDate.Text = Application.Item(Session("Language") & " Availability Date")
  ' With English as the language, this line reads the key "English Select Predefined Component".
  SelectPreDefined.Text = Application.Item(Session("Language") & " Select Predefined Component")
 End Sub
End Class
