Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class c
	Inherits System.Web.UI.Page

#Region "Button Events"
	''' <summary>
	''' Redirect to the Pre defined Schemas page.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub SelectPreDefined_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectPreDefined.Click
		' The relative URL resolves against this page's folder. This Redirect overload also ends
		' the response, so code placed after it never runs.
		Response.Redirect("PreDefinedComponent.aspx")
	End Sub
	''' <summary>
	''' Redirect to the Helpconsole page.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub HelpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpLink.Click
		Response.Redirect("HelpConsole.aspx")
	End Sub

#End Region


End Class
