' Declares the server controls of an ASP.NET page as WithEvents fields, so methods of the class
' can take their clicks and selection changes through Handles clauses. ASP.NET builds a new page
' instance for each request and sets each field to the control whose ID matches its name.
Imports Biz.BizObject
Imports System.Data.SqlClient

Partial Public Class AgentConsole
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Protected rather than Private, so the page class built from the markup, which derives from
    ''' this one, can assign the control; a Private field would stay Nothing.
    ''' </summary>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Renaming a field without changing the control ID in the markup leaves it unassigned, and a
    ''' Handles clause on it then never runs.
    ''' </summary>
    Protected WithEvents HelpDesk As System.Web.UI.WebControls.Button
    Protected WithEvents Contacts As System.Web.UI.WebControls.Button
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NumFoundLabel As System.Web.UI.WebControls.Label
    Protected WithEvents PageLabel1 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A RadioButtonList raises SelectedIndexChanged only on the next postback unless its
    ''' AutoPostBack is set.
    ''' </summary>
    Protected WithEvents IncidentRadioButton As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents Refresh As System.Web.UI.WebControls.Button
    Protected WithEvents Logout As System.Web.UI.WebControls.Button
    Protected WithEvents Button11 As System.Web.UI.WebControls.Button
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Button16 As System.Web.UI.WebControls.Button
    Protected WithEvents StartNewIncident As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton2 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents LinkButton1 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangeSettings As System.Web.UI.WebControls.LinkButton
    Protected WithEvents ChangePassword As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Whiteboard As System.Web.UI.WebControls.Button
    Protected WithEvents Assets As System.Web.UI.WebControls.Button
    Protected WithEvents Inventory As System.Web.UI.WebControls.Button
    Protected WithEvents Timelabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents QuickTicket As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Linkbutton4 As System.Web.UI.WebControls.LinkButton
    Protected WithEvents TimeTracking As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' ImageButton clicks pass ImageClickEventArgs with the click position, so their handlers
    ''' differ in signature from those of the Button fields.
    ''' </summary>
    Protected WithEvents ImageButton4 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton5 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents TimeTrackingImageButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panel5 As System.Web.UI.WebControls.Panel
    Protected WithEvents ImageButton3 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ProjectButton As System.Web.UI.WebControls.Button
    Protected WithEvents ErrorMessage As System.Web.UI.WebControls.Literal
    Protected WithEvents MainConsole As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Language As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents StartNewServiceRequest As System.Web.UI.WebControls.Button
    Protected WithEvents HelpLink As System.Web.UI.WebControls.LinkButton
    Protected WithEvents Survey As System.Web.UI.WebControls.Button
    Protected WithEvents SurveyImageButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ReleaseManagement As System.Web.UI.WebControls.Button
    Protected WithEvents ReleaseManagementImageButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents StartPreDefined As System.Web.UI.WebControls.LinkButton
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' A class-level Dim is a Private instance field; since the page object lives for one request,
    ''' its value is lost on the next postback unless saved elsewhere.
    ''' </summary>
    Dim CurrentSession As String

    ''' <summary>
    ''' Control fields are still Nothing when this runs, so setup that uses them belongs in Init or
    ''' Load.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
