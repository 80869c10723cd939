Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls


Partial Public Class IncidentApprovals
    Inherits System.Web.UI.Page
    ' Server.CreateObject through the business layer (Mono's throws "COM is not supported").
    Protected Shadows ReadOnly Property Server() As PageServer
        Get
            Return New PageServer(MyBase.Server)
        End Get
    End Property

    ''' <summary>
    ''' Init runs before view state is loaded and before Load, so whatever is set up here exists
    ''' when postback data and events are applied.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
