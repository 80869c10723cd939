' Declares the server controls of an ASP.NET page as protected fields, along with a per-instance
' session string, an empty constructor and an empty initialization routine. The page logic lives
' elsewhere. Handlers elsewhere reach the controls through these fields, and no method here
' changes any state.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web.Mail


Partial Public Class ServiceRequestConsole
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET links each of these fields to the control in the markup whose ID matches the field
    ''' name. If you rename a field without renaming its control ID, the field stays Nothing.
    ''' WithEvents lets methods attach to the control's events through Handles clauses.
    ''' </summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HelpDesk As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Panel6 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Datagrid2 As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Each RadioButtonList field reflects the item the user picked once the posted data has
    ''' loaded. Read it in or after Load, not during Init.
    ''' </summary>
    Protected WithEvents IncidentRadioButton As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents NumFoundLabel2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ChangeRadioButton As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Refresh As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Button16 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AdRotator1 As Global.System.Web.UI.WebControls.AdRotator
    Protected WithEvents StartNewIncident As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsole As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TimeLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text assigned to this Literal is written into the response as-is under its default Mode, so
    ''' it can carry markup. No wrapping element is added around it.
    ''' </summary>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents CheckMessageBoard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ImageButton4 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton1 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents KnowledgeImage As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton2 As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents ServiceConsole As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ServiceRequestButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents PreDefinedRequest As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Linkbutton3 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents MainConsoleLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents PreDefinedServiceRequest As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SurveyImageButton As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Survey As Global.System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartPreDefined As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents SubmitASurvey As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents CheckMyMessageBoard As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Language As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents ApproverRadioButtonList As Global.System.Web.UI.WebControls.RadioButtonList

    ''' <summary>
    ''' This field is declared without an initializer, so it starts as Nothing.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The runtime creates a new page object for each request, so this value is lost between
    ''' postbacks. Code that needs it again must store it and restore it, for example in Session or
    ''' ViewState. It starts as Nothing on every request.
    ''' </summary>
    Private CurrentSession As String

    ''' <summary>
    ''' This public parameterless constructor lets the runtime instantiate the page. It does no
    ''' setup, so every field starts at its default value.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
