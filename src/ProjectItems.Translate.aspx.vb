' Localizes the ProjectItems page by copying translated strings from application state onto its
' labels, buttons and links. Each string is found with a key made from the user's session language
' and a fixed English phrase. The page therefore relies on entries named this way already being in
' application state before the routine runs.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports System.Math
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls.HtmlTable
Imports System.Web.UI.HtmlControls.HtmlTableRow
Imports System.Web.UI.HtmlControls.HtmlInputFile
Partial Class ProjectItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Reads each caption from application state and writes it straight into the control's Text
    ''' property, keeping no state of its own. Running it again after the session language changes
    ''' updates the captions to the new language.
    ''' </summary>
    Private Sub Translate()

        ' The key is the session language, a space, then the phrase, so with a language of
        ' "French" this reads the entry "French Project Items". If Session("Language") is Nothing,
        ' the & operator treats it as an empty string and the key becomes " Project Items".
        ' Application.Item returns an Object that is converted to String on assignment, and a key
        ' with no entry gives Nothing, so the control shows no text.
        ProjectItemsLabel.Text = Application.Item(Session("Language") & " Project Items")
        DBIDLabel.Text = Application.Item(Session("Language") & " DBID")
        SearchButton.Text = Application.Item(Session("Language") & " Search")
        Project.Text = Application.Item(Session("Language") & " Project")
        Resources.Text = Application.Item(Session("Language") & " Resources")
        Phases.Text = Application.Item(Session("Language") & " Phases")
        Items.Text = Application.Item(Session("Language") & " Items")
        Attachments.Text = Application.Item(Session("Language") & " Attachments")
        Associations.Text = Application.Item(Session("Language") & " Associations")
        Dependencies.Text = Application.Item(Session("Language") & " Dependencies")
        Worklog.Text = Application.Item(Session("Language") & " Worklogs")
        Tracking.Text = Application.Item(Session("Language") & " Tracking")
        AddResource.Text = Application.Item(Session("Language") & " Add Resource To Item")
        Label3.Text = Application.Item(Session("Language") & " Item Details")
        ' Label1 gets the Phase entry here but is assigned again a few lines down with the
        ' Location entry. The statements run in order, so Location is the caption that remains.
        Label1.Text = Application.Item(Session("Language") & " Phase")
        Label4.Text = Application.Item(Session("Language") & " Item Costs")
        ProjectNameLabel.Text = Application.Item(Session("Language") & " Item Name")
        PriorityLabel.Text = Application.Item(Session("Language") & " Priority")
        CommentLabel.Text = Application.Item(Session("Language") & " Description")
        Label1.Text = Application.Item(Session("Language") & " Location")
        Label2.Text = Application.Item(Session("Language") & " Status")
        ' Several control names differ from their phrases: OwnershipTypeLabel shows the Sequence
        ' entry and TypeLabel the Sub-Type entry. The key string, not the control name, decides
        ' which text appears.
        OwnershipTypeLabel.Text = Application.Item(Session("Language") & " Sequence")
        TypeLabel.Text = Application.Item(Session("Language") & " Sub-Type")
        Label10.Text = Application.Item(Session("Language") & " Projected Cost")
        Label11.Text = Application.Item(Session("Language") & " Current Cost")
        Label13.Text = Application.Item(Session("Language") & " Percentage Complete")
        Label12.Text = Application.Item(Session("Language") & " Actual Cost")
        DateInformationLabel.Text = Application.Item(Session("Language") & " Item Dates")
        AuditDateLabel.Text = Application.Item(Session("Language") & " Audit Date")
        ' The date labels carry project terms. ReceivedDateLabel takes Proposed Start,
        ' DisposalDateLabel takes Deadline and DeployedDateLabel takes Proposed End. Further down,
        ' AvailabilityDateLabel and ReturnDateLabel take Actual Start and Actual End.
        ReceivedDateLabel.Text = Application.Item(Session("Language") & " Proposed Start")
        DisposalDateLabel.Text = Application.Item(Session("Language") & " Deadline")
        DeployedDateLabel.Text = Application.Item(Session("Language") & " Proposed End")
        CompanyLabel.Text = Application.Item(Session("Language") & " Company")
        BusinessUnitLabel.Text = Application.Item(Session("Language") & " Business Unit")
        SiteLabel.Text = Application.Item(Session("Language") & " Site")
        OrganizationLabel.Text = Application.Item(Session("Language") & " Organization")
        DepartmentLabel.Text = Application.Item(Session("Language") & " Department")
        AssignedToLabel.Text = Application.Item(Session("Language") & " Assigned To")
        Tier1Label.Text = Application.Item(Session("Language") & " Tier 1")
        Tier2Label.Text = Application.Item(Session("Language") & " Tier 2")
        Tier3Label.Text = Application.Item(Session("Language") & " Tier 3")
        Tier4Label.Text = Application.Item(Session("Language") & " Tier 4")
        AvailabilityDateLabel.Text = Application.Item(Session("Language") & " Actual Start")
        ReturnDateLabel.Text = Application.Item(Session("Language") & " Actual End")
        Delete.Text = Application.Item(Session("Language") & " Delete")
        Yes.Text = Application.Item(Session("Language") & " Yes")
        No.Text = Application.Item(Session("Language") & " No")
        IdentificationLabel.Text = Application.Item(Session("Language") & " Identification")
        AssetCategorizationLabel.Text = Application.Item(Session("Language") & " Item Categorization")
        MainConsole.Text = Application.Item(Session("Language") & " Main Console")
        ProjectConsole.Text = Application.Item(Session("Language") & " Project Console")
        HelpLink.Text = Application.Item(Session("Language") & " Help")
        ' ReceivedDateLabel here, and AvailabilityDateLabel below, are assigned again with the
        ' same keys used earlier, so these lines leave their captions as they were.
        ReceivedDateLabel.Text = Application.Item(Session("Language") & " Proposed Start")
        ChangeSettings.Text = Application.Item(Session("Language") & " Change My Profile")
        ChangePassword.Text = Application.Item(Session("Language") & " Change My Password")
        Label8.Text = Application.Item(Session("Language") & " Item Resources")
        Logout.Text = Application.Item(Session("Language") & " Logout")
        AvailabilityDateLabel.Text = Application.Item(Session("Language") & " Actual Start")
        SaveProjectItem.Text = Application.Item(Session("Language") & " Save")
        ClearProjectItem.Text = Application.Item(Session("Language") & " Clear")
        ' Each phrase must match the application key exactly, including punctuation, so this
        ' lookup needs an entry named "<language> Item Resource(s)" with the parentheses.
        ItemResourceLabel.Text = Application.Item(Session("Language") & " Item Resource(s)")
        SelectResourceLabel.Text = Application.Item(Session("Language") & " Select Resource")
        ' LinkButton2 receives the My Open Projects entry. Its name does not show which caption it
        ' holds, so it is found only through this key.
        LinkButton2.Text = Application.Item(Session("Language") & " My Open Projects")

    End Sub

End Class
