' Declares the server controls of a Web Forms page as fields of its code-behind class, so code in
' the class can read and set them and handle their events. The page framework fills each field
' from the markup control whose ID matches the field name. That means renaming either the field or
' the ID alone breaks the link. The controls form navigation links, section buttons, three
' DataGrids, and three parallel input groups prefixed pp, sc and a. Each group also has an ID box,
' a clear button, remove buttons and an empty-list label.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Navigation links and the Logout button. WithEvents lets a method of this class attach to
    ''' their Click events with a Handles clause instead of calling AddHandler.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Knowledgebase As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Panel9 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Section buttons for moving between related views of a project.
    ''' </summary>
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Items, unlike its neighbours, is declared without WithEvents, so no Handles clause can name
    ''' it. Any handler for it has to be attached with AddHandler or through the markup.
    ''' </summary>
    Protected Items As System.Web.UI.WebControls.Button
    Protected WithEvents Phases As System.Web.UI.WebControls.Button
    Protected WithEvents Resources As System.Web.UI.WebControls.Button
    Protected WithEvents Project As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Role As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents AddIndividual As System.Web.UI.WebControls.Button
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents AddAsset As System.Web.UI.WebControls.Button
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Tracking As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Three grids. Which list each one displays is set where it is bound, not by these
    ''' declarations or by their numbering.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Datagrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Datagrid3 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents ResourceLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Inputs for the pp group: agent list, overtime rate, booking type, status, role and standard
    ''' rate. The rates are plain TextBoxes, so their Text arrives as a string and any numeric use
    ''' needs parsing and handling of blank or malformed input.
    ''' </summary>
    Protected WithEvents ppAgentList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ppOvertimeRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents ppBookingType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ppStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ppRole As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents ppStandardRate As System.Web.UI.WebControls.TextBox

    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The sc inputs mirror the pp inputs one for one, with the same control type for each of agent
    ''' list, role, booking type, status and the two rates. A change to one group's form fields has
    ''' a direct counterpart in the other.
    ''' </summary>
    Protected WithEvents scStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents scStandardRate As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The asset group has an asset list, standard and overtime rates, and projected and actual
    ''' costs, all cost and rate values as TextBoxes. It has no role, booking type or agent list,
    ''' and its status list is the separately declared AssetStatus.
    ''' </summary>
    Protected WithEvents aAsset As System.Web.UI.WebControls.DropDownList
    Protected WithEvents aStandardRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents aOvertimeRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents aProjectedCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents aActualCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents scBookingType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents scOvertimeRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents scRole As System.Web.UI.WebControls.DropDownList
    Protected WithEvents scAgentList As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Each group has an ID TextBox paired with a Label. Keep the committee label's field name
    ''' exactly as declared, since it must equal its control ID.
    ''' </summary>
    Protected WithEvents ProjectPlayerResourceID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ProjectPlayerResourceIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SteeringCommitteeResourceID As System.Web.UI.WebControls.TextBox
    Protected WithEvents SteeeringCommitteeResourceIDLabel As System.Web.UI.WebControls.Label

    Protected WithEvents AssetResourceID As System.Web.UI.WebControls.TextBox
    Protected WithEvents AssetResourceIDLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' AddSteeringCommitteeResource is the committee group's add button, next to AddIndividual and
    ''' AddAsset declared above.
    ''' </summary>
    Protected WithEvents AddSteeringCommitteeResource As System.Web.UI.WebControls.Button
    Protected WithEvents AssetStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' One clear button per group: pp, asset and steering committee.
    ''' </summary>
    Protected WithEvents ProjectPlayerClear As System.Web.UI.WebControls.Button
    Protected WithEvents AssetClear As System.Web.UI.WebControls.Button
    Protected WithEvents SteeringCommitteeClear As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' One label per group, for the case where that group's list has no entries.
    ''' </summary>
    Protected WithEvents CurrentlyNoProjectPlayersLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CurrentlyNoProjectAssetsLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CurrentlyNoSteeringCommitteeMembersLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each group has a Remove button plus a Yes and a No button. The nine are declared in mixed
    ''' order rather than grouped.
    ''' </summary>
    Protected WithEvents RemoveProjectPlayerYes As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveAssetYes As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveProjectPlayerNo As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveAssetNo As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveSteeringCommitteeMemberNo As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveProjectPlayer As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveSteeringCommitteeMemberYes As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveAsset As System.Web.UI.WebControls.Button
    Protected WithEvents RemoveSteeringCommitteeMember As System.Web.UI.WebControls.Button
    Protected WithEvents Worklog As System.Web.UI.WebControls.Button
    Protected WithEvents ProjectConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Dependencies As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' A Literal renders its Text without a surrounding element. In its default mode the text is
    ''' also not HTML-encoded, so whatever is assigned here reaches the page as markup.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal

    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Plain Object field kept inside the designer region beside the empty InitializeComponent; no
    ''' control is bound to it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

#End Region


End Class
