' Declares the server controls of an ASP.NET page as fields the page class can reach, and wires
' the page's Init event to an initialization routine that does nothing. Each control field is
' Protected WithEvents, so the page framework can assign the control whose markup ID matches the
' field name, and any handler can attach to the control's events through a Handles clause. At
' Init, the page runs the designer's InitializeComponent, which is empty. The constructor is also
' empty, so all page behavior depends on event handlers attached to these controls.
Partial Public Class IncidentAttributes
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Each field stays Nothing unless the markup holds a control with exactly the same ID.
    ''' Renaming either the ID or the field breaks that link and any Handles clause bound to it.
    ''' </summary>
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssetAttributeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents GoBack As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DataGrid only renders rows after a data source is set and DataBind is called on it.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' The two DropDownLists keep their items and selection in view state across postbacks, so they
    ''' need not be refilled on every request.
    ''' </summary>
    Protected WithEvents AttributesList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ValuesList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Attribute As System.Web.UI.WebControls.TextBox
    Protected WithEvents AttributeValueTextBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents SaveAttribute As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' No and Yes are separate Button controls, each raising its own Click event.
    ''' </summary>
    Protected WithEvents No As System.Web.UI.WebControls.Button
    Protected WithEvents Yes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttribute As System.Web.UI.WebControls.Button
    Protected WithEvents Search As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' DBID is an ordinary TextBox, so its Text value comes back from the browser on each postback.
    ''' </summary>
    Protected WithEvents DBID As System.Web.UI.WebControls.TextBox
    Protected WithEvents CreateNewAsset As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitterLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Submitter As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedByLabel As System.Web.UI.WebControls.Label
    Protected WithEvents LastModifiedDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents SubmitDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastModifiedDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents SelectPreDefinedAttributeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewComponent As System.Web.UI.WebControls.LinkButton
    Protected WithEvents AssetConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' ErrorMessage is a Literal, which writes its Text into the page as-is, with no wrapping span
    ''' as a Label adds.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents SearchButton As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' These Buttons each post the form back, so the page's Load runs before any of their Click
    ''' handlers.
    ''' </summary>
    Protected WithEvents Incident As System.Web.UI.WebControls.Button
    Protected WithEvents Worklogs As System.Web.UI.WebControls.Button
    Protected WithEvents ImpactedAreas As System.Web.UI.WebControls.Button
    Protected WithEvents Resolution As System.Web.UI.WebControls.Button
    Protected WithEvents Associations As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents Audit As System.Web.UI.WebControls.Button
    Protected WithEvents AddNewSetOfRequestFields As System.Web.UI.WebControls.Button
    Protected WithEvents Attributes As System.Web.UI.WebControls.Button
    Protected WithEvents Approvals As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ClearAttributes As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Init fires before Load and before postback data is applied, so setup done here reaches the
    ''' controls before event handlers run.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The framework creates the page through this parameterless constructor on every request, so
    ''' instance fields do not persist between requests.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
