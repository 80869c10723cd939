Option Strict On
Option Explicit On

Partial Public Class Problem
    Inherits System.Web.UI.Page

End Class
