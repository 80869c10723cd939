Imports ADODB
Imports System.Diagnostics.Debug
Imports System.Math

Partial Public Class Requisition
    Inherits System.Web.UI.Page

End Class
