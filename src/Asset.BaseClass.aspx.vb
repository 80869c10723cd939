Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Partial Public Class Asset
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


#End Region


End Class
