' Declares the server-side fields for a Web Forms page's controls, which include labels, a data
' grid, date text boxes, drop-down filters, export options, buttons and link buttons, so that page
' code can read them and handle their events. It also holds two instance fields, for a session ID
' and an ADODB Recordset. At Init it calls the designer's InitializeComponent, which is empty.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB


Partial Public Class SLAStatistics
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' ASP.NET assigns each of these fields the control whose ID matches its name, and WithEvents
    ''' lets Handles clauses attach to that control's events. Renaming a field without also changing
    ''' the control ID breaks that link.
    ''' </summary>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    Protected WithEvents About As System.Web.UI.WebControls.LinkButton
    Protected WithEvents SiteFeedback As System.Web.UI.WebControls.LinkButton
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents FrequentlyAsked As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents EAModule As System.Web.UI.WebControls.DropDownList
    Protected WithEvents StartDateLabel As System.Web.UI.WebControls.Label
    Protected WithEvents StartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Status As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents EndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents ShowSLAEntries As System.Web.UI.WebControls.Button
    Protected WithEvents SLA As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Clear As System.Web.UI.WebControls.Button
    Protected WithEvents SLAConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ShowSLAViolations As System.Web.UI.WebControls.Button
    Protected WithEvents OutstandingSLAEntries As System.Web.UI.WebControls.Button
    Protected WithEvents ShowCompletedSLAEntries As System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents ExportToApplication As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents PrintReport As System.Web.UI.WebControls.Button
    Protected WithEvents Panel21 As System.Web.UI.WebControls.Panel
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label


    ''' <summary>
    ''' This instance field starts as Nothing on every request, because a new page object is created
    ''' for each one.
    ''' </summary>
    Dim CurrentSession As String   'gets the session ID to display incident log/progress in case it needs to be changed
    ''' <summary>
    ''' Each page instance gets its own new Recordset, so this declaration alone does not carry
    ''' results across postbacks.
    ''' </summary>
    Dim CurrentIncidentSearchResults As New ADODB.Recordset    'holds the current search results

    ''' <summary>
    ''' The constructor only calls the base Page constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Because this handles the page's Init event, InitializeComponent runs before Load-stage code.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
