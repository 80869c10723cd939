' Declares the ProjectItems ASP.NET page class with one private string field, an empty constructor
' and an empty initializer.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Array
Imports System.String
Imports Biz.User
Imports Biz.Globals
Imports Biz.Dbase

Partial Class ProjectItems
    Inherits System.Web.UI.Page

#Region "Variables"
    Private CurrentSession As String

#End Region

#Region " Web Form Designer Generated Code "
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Only the base Page constructor runs.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
#End Region

End Class
