Imports System.Web

Partial Public Class Company
    Inherits System.Web.UI.Page

End Class
