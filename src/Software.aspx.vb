Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FreeTextBoxControls
Imports System.Net.Mail
Imports System.Web.UI.WebControls.WebControl

Partial Public Class Software
    Inherits System.Web.UI.Page

End Class
