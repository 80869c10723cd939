Partial Public Class Task
    Inherits System.Web.UI.Page

End Class
