Imports BMC.ARSystem
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Mail
Imports System.io
Imports Microsoft.Web.UI.WebControls


Partial Public Class Change
    Inherits System.Web.UI.Page


End Class
