Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Public Class Agents
    Inherits System.Web.UI.Page

End Class
