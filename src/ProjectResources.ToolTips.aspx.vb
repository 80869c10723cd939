' Checks whether the session language is English inside a private ProjectResources page routine.
Imports System.Data.OleDb

Partial Class ProjectResources
    Inherits System.Web.UI.Page



    Private Sub LoadToolTips()
        If (Session("Language") = "English") Then
        End If
    End Sub

End Class
