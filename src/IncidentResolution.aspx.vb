#Region " Imports "

Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

#End Region

Partial Class IncidentResolution
Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' This runs in the Init stage, before view state is restored and before Load. Anything wired
    ''' up here is therefore in place before any postback event handler runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Page Variables "
#End Region

#Region " Page Events "
#End Region

#Region " Event Procedures "
#End Region

#Region " Methods "
#End Region

#Region " Validation "
#End Region

End Class
