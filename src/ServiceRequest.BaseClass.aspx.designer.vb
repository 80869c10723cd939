Option Strict On
Option Explicit On

Partial Public Class ServiceRequest
    Inherits System.Web.UI.Page

End Class
