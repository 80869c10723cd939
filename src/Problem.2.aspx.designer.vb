Partial Public Class Problem
    Inherits System.Web.UI.Page

End Class
