Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Requisition
    Inherits System.Web.UI.Page


End Class
