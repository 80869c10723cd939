Partial Public Class ServiceRequestPurchaseOrder
    Inherits System.Web.UI.Page

End Class
