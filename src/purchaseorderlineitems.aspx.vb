Imports System.Web.Mail
Imports System.Data.Odbc
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared

Partial Class PurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Does nothing beyond the implicit call to the Page base constructor. ASP.NET creates page
    ''' instances through a public parameterless constructor, so this signature must stay public and
    ''' take no arguments.
    ''' </summary>
    Public Sub New()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' WithEvents fields hold Nothing until assigned, so reading a property such as Text before
    ''' then throws a NullReferenceException. Assigning a different control detaches Handles-bound
    ''' handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Protected WithEvents IncidentButton As System.Web.UI.WebControls.Button
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' In the code-behind model, a field is bound to a markup control only when its name matches
    ''' that control's ID. Renaming a field or an ID without the other leaves the field as Nothing.
    ''' </summary>
    Protected WithEvents WorklogTable As System.Web.UI.WebControls.Table
    Protected WithEvents WorklogDuration As System.Web.UI.WebControls.TextBox
    Protected WithEvents DurationLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ItemCostLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents WorkLogDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CommentLabel As System.Web.UI.WebControls.Label
    Protected WithEvents WorklogEntry As System.Web.UI.WebControls.TextBox
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton3 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents EasyAccessAdmin As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogLabel As System.Web.UI.WebControls.Label
    Protected WithEvents GoBack As System.Web.UI.WebControls.Button
    Protected WithEvents ReportButton As System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents WorklogButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Knowledgebasebutton As System.Web.UI.WebControls.Button
    Protected WithEvents Whiteboard As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents DescriptionLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PartNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents PartNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ItemNumberLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ItemNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents AddLineItem As System.Web.UI.WebControls.Button
    Protected WithEvents Description As System.Web.UI.WebControls.TextBox
    Protected WithEvents RemoveLineItem As System.Web.UI.WebControls.Button
    Protected WithEvents LineItemAmount As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents StatusLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' SelectedIndex is -1 while the list holds no items. Read SelectedValue only after the list
    ''' has been filled.
    ''' </summary>
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DateReceivedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ItemInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedInformationLabel As System.Web.UI.WebControls.Label
    Protected WithEvents QuantityReceivedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ReceivedCostLabel As System.Web.UI.WebControls.Label
    Protected WithEvents QuantityRequestedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents DateReceived As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReceivedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents QuantityReceived As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReceivedCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents QuantityRequested As System.Web.UI.WebControls.TextBox
    Protected WithEvents ItemCost As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DBIDLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Clear As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Unlike a Label, a Literal renders its Text with no surrounding span element, so it cannot
    ''' carry style attributes of its own.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents AddasAsset As System.Web.UI.WebControls.Button
    Protected WithEvents AddToCatalogue As System.Web.UI.WebControls.Button
    Protected WithEvents ShowPOLineItems As System.Web.UI.WebControls.Button
    Protected WithEvents AddItemToCatalogue As System.Web.UI.WebControls.Button
    Protected WithEvents PrintPurchaseOrder As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The type is written with its full namespace, so this declaration does not rely on the
    ''' CrystalDecisions.Web import at the top. The viewer displays whatever report object is
    ''' assigned to its ReportSource.
    ''' </summary>
    Protected WithEvents CrystalReportViewer1 As CrystalDecisions.Web.CrystalReportViewer
    Protected WithEvents PreviewPurchaseOrderButton As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' These four lists are declared as a group. Like Status, each reports SelectedIndex -1 until
    ''' it has items.
    ''' </summary>
    Protected WithEvents ProductDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents VersionDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents PlatformDropDown As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DatabaseDropDown As System.Web.UI.WebControls.DropDownList

    ''' <summary>
    ''' Like every control field above, this one is Protected, so the page class built from the
    ''' markup, which derives from this class, can reach it while unrelated classes cannot.
    ''' </summary>
    Protected WithEvents AddToMyFavorites As System.Web.UI.WebControls.Button


End Class
