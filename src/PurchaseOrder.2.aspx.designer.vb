Option Strict On
Option Explicit On


Partial Public Class PurchaseOrder
    Inherits System.Web.UI.Page

End Class
