' Declares the server controls of an ASP.NET page as protected WithEvents fields and gives the
' page a default constructor, with no page logic of its own. The controls are navigation link
' buttons, section buttons, labels, text boxes, drop-down lists and two data grids. Because each
' field is WithEvents, any method declared with a Handles clause on one of them is attached to
' that control's events automatically once the field has been assigned its control.
Partial Public Class ChangeAssociations
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' These fields are Protected so that the page class ASP.NET builds from the markup, which
    ''' inherits this class, can assign each control to the field whose name matches its ID;
    ''' renaming a field here therefore has to be matched by the control's ID in the markup.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Logout is declared as a Button, unlike the navigation link buttons around it, so the control
    ''' with this ID in the markup must also be a Button for the typed field to match.
    ''' </summary>
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssociationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DeleteAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents ModuleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteriaLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CurrentAssocationsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SearchCriteriatitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AddAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents ClearAssociation As System.Web.UI.WebControls.Button
    Protected WithEvents AssociationTypeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents AssociationType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents IsAssociatedToLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' EAModuleID, AssociatedID and AssociationDBID are free-text TextBox controls, so their values
    ''' arrive as strings typed by the user rather than being limited to a fixed set of choices as
    ''' AssociatedEAModule and Status are.
    ''' </summary>
    Protected WithEvents EAModuleID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetIDLabel As System.Web.UI.WebControls.Label

    'This label will be used to give a short summary of what we are doing to help the user distinguish betwen associations
    'With this the user will easily have a way of knowing the difference between say association from a change request and association to a change request.
    Protected WithEvents AssociationSummaryLabel As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Visual Basic ignores case in identifiers, so the differing capitalization of DataGrid1 and
    ''' Datagrid2 plays no part in telling them apart; only the trailing digit does.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Datagrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents AssociatedEAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents SaveCriteria As System.Web.UI.WebControls.Button
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents AssociatedID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssociationDBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents PrimaryDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents PrimaryDescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents TasksButton As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents ApprovalsButton As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    Protected WithEvents ChangeConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorkLog As System.Web.UI.WebControls.Button
    Protected WithEvents Finances As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreasButton As System.Web.UI.WebControls.Button
    Protected WithEvents NewChangeRequest As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyPendingApprovals As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MyChangeRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Calls only the base Page constructor. The designer's InitializeComponent above is empty and
    ''' is not called here, so no control is created or wired in code during construction; the
    ''' controls come from the page markup.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

End Class
