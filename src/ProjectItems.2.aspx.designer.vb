Partial Public Class ProjectItems
    Inherits System.Web.UI.Page

End Class
