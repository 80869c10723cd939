Partial Public Class KnownError
    Inherits System.Web.UI.Page

End Class
