' Declares the server controls of the Site page as fields on its partial class, alongside the
' designer initialization hook that runs when the page initializes. Each control field is
' Protected and WithEvents, so ASP.NET can attach the matching controls from the page markup and
' event handlers can subscribe through Handles clauses. No request processing happens here.
#Region "Namespaces"

Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

#End Region

Partial Public Class Site : Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs through the Handles Me.Init clause before the Load stage. It calls InitializeComponent,
    ''' whose body is empty, so it currently sets nothing up.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Each field name must match a control ID in the page markup for ASP.NET to assign the control
    ''' at runtime. Renaming a field without its markup ID leaves it Nothing, and any code using it
    ''' then throws a NullReferenceException.
    ''' </summary>
    Protected WithEvents DeleteJournalEntry As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntryNo As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteJournalEntryYes As System.Web.UI.WebControls.Button
    Protected WithEvents AttachmentComments As System.Web.UI.WebControls.TextBox
    Protected WithEvents AttachmentComment As System.Web.UI.WebControls.Label
    Protected WithEvents ShowAttachment As System.Web.UI.WebControls.Button
    Protected WithEvents SaveToDisk As System.Web.UI.WebControls.Button
    Protected WithEvents ShowProjects As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowChangeRequests As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowOpenIncidents As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAssets As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttributes As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowJournalEntries As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAudit As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowAttachments As System.Web.UI.WebControls.LinkButton
    Protected WithEvents DeleteAttributeYes As System.Web.UI.WebControls.Button
    Protected WithEvents DeleteAttributeNo As System.Web.UI.WebControls.Button
    Protected WithEvents ShowAssociations As System.Web.UI.WebControls.LinkButton
    Protected WithEvents OrLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CreateNewAttributeLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents ValueLabel2 As System.Web.UI.WebControls.Label
    Protected WithEvents JournalEntriesButton As System.Web.UI.WebControls.Button
    Protected WithEvents AttributesButton As System.Web.UI.WebControls.Button
    Protected WithEvents Attachments As System.Web.UI.WebControls.Button
    Protected WithEvents ContactConsole As System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' A Literal writes its Text into the response without wrapping it in an element, so no span or
    ''' styling surrounds the message.
    ''' </summary>
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    ''' <summary>
    ''' A posted file reaches this control only if the enclosing form is sent as
    ''' multipart/form-data.
    ''' </summary>
    Protected WithEvents FileInput As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ClearAttribute As System.Web.UI.WebControls.Button

End Class
