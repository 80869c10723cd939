#Region "Imports"

Imports System.Windows.Forms
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports Biz.Util
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI
Imports System.Web

#End Region

Partial Public Class PurchaseOrderCatalogue
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each field name must match the ID of a control in the page markup. ASP.NET assigns the
    ''' control instance to the field with that name, so renaming one side only leaves the field as
    ''' Nothing, and any use of it then throws NullReferenceException.
    ''' </summary>
    Protected WithEvents IncidentButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents WorklogTable As Global.System.Web.UI.WebControls.Table
    Protected WithEvents WorklogDuration As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DurationLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ItemCostLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents WorklogDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkLogDateLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CommentLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents WorklogEntry As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents About As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents EasyAccessAdmin As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents GoBack As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ReportButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Knowledgebasebutton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Whiteboard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Audit As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Associations As Global.System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DescriptionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PartNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents PartNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ItemNumberLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ItemNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddLineItem As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Description As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RemoveLineItem As Global.System.Web.UI.WebControls.Button
    Protected WithEvents LineItemAmount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Status As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DateReceivedLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedByLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ItemInformationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedInformationLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuantityReceivedLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedCostLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents QuantityRequestedLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DateReceived As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ReceivedBy As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents QuantityReceived As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ReceivedCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents QuantityRequested As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ItemCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DBID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Yes As Global.System.Web.UI.WebControls.Button
    Protected WithEvents No As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Clear As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents AddasAsset As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddToCatalogue As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ShowItemCatalogue As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ShowPOLineItems As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddItemToCatalogue As Global.System.Web.UI.WebControls.Button
    Protected WithEvents PrintPurchaseOrder As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The viewer type lives in the CrystalDecisions.Web namespace, which the imports at the top of
    ''' the file do not bring in. The project must reference the Crystal Reports web assembly for
    ''' this declaration to compile.
    ''' </summary>
    Protected WithEvents CrystalReportViewer1 As Global.CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents CompanyDropDownList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ProductLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VersionLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PlatformLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DatabaseLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Product As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Version As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Platform As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Database As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ProductDropDown As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents VersionDropDown As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents PlatformDropDown As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DatabaseDropDown As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The runtime creates the page through this public parameterless constructor, and adding
    ''' required parameters stops the page from being built. The controls are assigned to the fields
    ''' above only after construction, so none of them may be used here. Setup that touches controls
    ''' belongs in Init or Load.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region
#Region "Declarations"



#End Region
End Class
