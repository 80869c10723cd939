' Sets the visible text of the asset page's tabs, section headings, field labels, menu links and
' buttons to the user's language. Each caption is read from application-wide state with a key
' built from the session's language value, a space and a fixed English phrase. The phrase table
' must already be in application state under those exact keys before Translate runs. Translate is
' private to the page class, reads only shared state and changes only the Text of controls.
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms


Partial Public Class Asset
    Inherits System.Web.UI.Page

#Region "Translator"

    ''' <summary>
    ''' Every line follows one pattern: Session "Language" concatenated with a space and an English
    ''' phrase gives the Application key, so "French" and "Search" look up "French Search". If the
    ''' session holds no language, VB string concatenation treats Nothing as empty, so the key
    ''' becomes " Search".
    ''' </summary>
    Private Sub Translate()
        ' Keys must match stored entries exactly, including case and spacing. A key with no entry
        ' yields Nothing, so the control gets no caption.
        Me.SearchButton.Text = Application.Item(Session.Item("Language") & " Search")
        Me.Assets.Text = Application.Item(Session.Item("Language") & " Assets")
        Me.Components.Text = Application.Item(Session.Item("Language") & " Components")
        Me.Attributes.Text = Application.Item(Session.Item("Language") & " Attributes")
        Me.Financing.Text = Application.Item(Session.Item("Language") & " Finances")
        Me.AssetAttachments.Text = Application.Item(Session.Item("Language") & " Attachments")
        Me.Associations.Text = Application.Item(Session.Item("Language") & " Associations")
        Me.Audit.Text = Application.Item(Session.Item("Language") & " Audit")

        ' The tab captions end here. The lines that follow label the asset header: its ID, status
        ' and status reason.
        Me.Schedule.Text = Application.Item(Session.Item("Language") & " Schedule")
        Me.AssetTrackingLabel.Text = Application.Item(Session.Item("Language") & " Asset Information")
        Me.AssetIDLabel.Text = Application.Item(Session.Item("Language") & " Asset")
        Me.StatusLabel.Text = Application.Item(Session.Item("Language") & " Status")
        Me.ReasonLabel.Text = Application.Item(Session.Item("Language") & " Status Reason")

        'Asset Detail 
        Me.AssetNameLabel.Text = Application.Item(Session.Item("Language") & " Asset Name")
        ' Priority, backup asset, comment and impact belong to the asset detail group that starts
        ' with the asset name.
        Me.PriorityLabel.Text = Application.Item(Session.Item("Language") & " Priority")
        Me.BackupAssetIDLabel.Text = Application.Item(Session.Item("Language") & " Backup AssetID")
        Me.CommentLabel.Text = Application.Item(Session.Item("Language") & " Comment")
        Me.ImpactLabel.Text = Application.Item(Session.Item("Language") & " Impact")

        ' These labels share the General Information heading set first: company down to tag
        ' number.
        Me.GeneralInformationLabel.Text = Application.Item(Session.Item("Language") & " General Information")
        Me.CompanyLabel.Text = Application.Item(Session.Item("Language") & " Company")
        Me.BusinessUnitLabel.Text = Application.Item(Session.Item("Language") & " Business Unit")
        Me.SiteLabel.Text = Application.Item(Session.Item("Language") & " Site")
        Me.OrganizationLabel.Text = Application.Item(Session.Item("Language") & " Organization")
        Me.DepartmentLabel.Text = Application.Item(Session.Item("Language") & " Department")
        Me.AssignedToLabel.Text = Application.Item(Session.Item("Language") & " Assigned To")
        Me.TagNumberLabel.Text = Application.Item(Session.Item("Language") & " Tag Number")

        ' Product identity labels run from model number through supplier and the first tier. The
        ' phrase "Mfg Name" must be stored with that exact spelling.
        Me.ModelNumberLabel.Text = Application.Item(Session.Item("Language") & " Model Number")
        Me.PartNumberLabel.Text = Application.Item(Session.Item("Language") & " Part Number")
        Me.SerialNumberLabel.Text = Application.Item(Session.Item("Language") & " Serial Number")
        Me.ClassLabel.Text = Application.Item(Session.Item("Language") & " Class")
        Me.TypeLabel.Text = Application.Item(Session.Item("Language") & " Type")
        Me.MfgNameLabel.Text = Application.Item(Session.Item("Language") & " Mfg Name")
        Me.SupplierNameLabel.Text = Application.Item(Session.Item("Language") & " Supplier Name")
        Me.Tier1Label.Text = Application.Item(Session.Item("Language") & " Tier 1")

        ' Tiers 2 to 4 carry on the categorization labels started with Tier 1.
        Me.Tier2Label.Text = Application.Item(Session.Item("Language") & " Tier 2")
        Me.Tier3Label.Text = Application.Item(Session.Item("Language") & " Tier 3")
        Me.Tier4Label.Text = Application.Item(Session.Item("Language") & " Tier 4")
        Me.VersionLabel.Text = Application.Item(Session.Item("Language") & " Version")
        Me.SupportedLabel.Text = Application.Item(Session.Item("Language") & " Supported")
        Me.OwnershipTypeLabel.Text = Application.Item(Session.Item("Language") & " Ownership")
        ' Label1 is captioned with the "Location" phrase.
        Me.Label1.Text = Application.Item(Session.Item("Language") & " Location")

        ' Section headings are looked up the same way as field labels.
        Me.AssetCategorizationLabel.Text = Application.Item(Session.Item("Language") & " Asset Categorization")

        Me.IdentificationLabel.Text = Application.Item(Session.Item("Language") & " Identification")

        ' The date group heading and each lifecycle date label, from received to audit, come next.
        Me.DateInformationLabel.Text = Application.Item(Session.Item("Language") & " Date Information")
        Me.ReceivedDateLabel.Text = Application.Item(Session.Item("Language") & " Received Date")
        Me.AvailabilityDateLabel.Text = Application.Item(Session.Item("Language") & " Availability Date")
        Me.DeployedDateLabel.Text = Application.Item(Session.Item("Language") & " Deployed Date")
        Me.ReturnDateLabel.Text = Application.Item(Session.Item("Language") & " Return Date")
        Me.DisposalDateLabel.Text = Application.Item(Session.Item("Language") & " Disposal Date")
        Me.AuditDateLabel.Text = Application.Item(Session.Item("Language") & " Audit Date")
        ' Navigation and profile links share the same lookup as the form fields.
        Me.MainConsole.Text = Application.Item(Session.Item("Language") & " Main Console")
        Me.AssetConsole.Text = Application.Item(Session.Item("Language") & " Asset Console")
        Me.HelpLink.Text = Application.Item(Session.Item("Language") & " Help")
        Me.ChangeSettings.Text = Application.Item(Session.Item("Language") & " Change My Profile")
        Me.ChangePassword.Text = Application.Item(Session.Item("Language") & " Change My Password")
        Me.CreateNewAsset.Text = Application.Item(Session.Item("Language") & " Create New Asset")
        Me.SelectPreDefinedAsset.Text = Application.Item(Session.Item("Language") & " Select Pre-Defined Asset")
        Me.Logout.Text = Application.Item(Session.Item("Language") & " Logout")

        ' Action button captions: save, clear and delete.
        Me.SaveAsset.Text = Application.Item(Session.Item("Language") & " Save")
        Me.ClearButton.Text = Application.Item(Session.Item("Language") & " Clear")
        Me.DeleteAsset.Text = Application.Item(Session.Item("Language") & " Delete")
        ' Yes and No are looked up separately from the other buttons. Each needs its own entry per
        ' language.
        Me.Yes.Text = Application.Item(Session.Item("Language") & " Yes")
        Me.No.Text = Application.Item(Session.Item("Language") & " No")

        ' The key phrase here is "Save as Pre-Defined", hyphen included.
        Me.SavePreDefinedAsset.Text = Application.Item(Session.Item("Language") & " Save as Pre-Defined")

        ' The Licenses tab is captioned separately from the tab list at the top.
        Me.Licenses.Text = Application.Item(Session.Item("Language") & " Licenses")

        ' This repeats the serial number lookup with the same key, so the label's text is
        ' unchanged.
        Me.SerialNumberLabel.Text = Application.Item(Session.Item("Language") & " Serial Number")
        ' This runs after the earlier assignment to SelectPreDefinedAsset, so the link ends up
        ' showing the "Predefined Asset" phrase rather than "Select Pre-Defined Asset".
        Me.SelectPreDefinedAsset.Text = Application.Item(Session.Item("Language") & " Predefined Asset")

    End Sub

#End Region

End Class
