Imports System.ComponentModel
Imports Microsoft.VisualBasic

Partial Public Class Incident
    Inherits System.Web.UI.Page

    '''<summary>
    '''InitializeComponent required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

#Region "Page_Init"
    ''' <summary>
    ''' Handles Me.Init ties this to the page's Init event, which fires before view state and posted
    ''' form values are loaded into the controls and before any postback event handlers run. Setup
    ''' done through InitializeComponent is therefore in place before the page restores control
    ''' state. Moving the call to Load would put it after that restore.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        '
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        '
        InitializeComponent()

    End Sub

#End Region


End Class
