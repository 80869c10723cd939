Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports Microsoft.Reporting.WebForms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Partial Public Class Incident
    Inherits System.Web.UI.Page

#Region "Incident Declarations"

#End Region

End Class
