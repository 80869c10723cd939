' Part of the ProjectItems web page: a private routine that checks the session's Language setting
' for English.
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class ProjectItems
    Inherits System.Web.UI.Page

#Region "Private Methods"

    Private Sub LoadToolTips()
        ' The session value is an Object, so this comparison is resolved at run time without a
        ' cast.
        If Session("Language") = "English" Then
        End If
    End Sub

#End Region
   
End Class
