Imports System.Web.UI.WebControls

Partial Class TimeCalendar
	Inherits System.Web.UI.Page

End Class
