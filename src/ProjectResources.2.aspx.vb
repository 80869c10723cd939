Partial Public Class ProjectResources
    Inherits System.Web.UI.Page

End Class
