Option Strict On
Option Explicit On


Partial Public Class PurchaseOrder
    Inherits Global.System.Web.UI.Page

End Class
