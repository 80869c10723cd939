Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class ServiceRequestPurchaseOrderLineItems
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles Me.Init makes this run in the page's Init stage, which comes before view state and
    ''' posted values are loaded and before Load and any button click handler fire. Whatever
    ''' InitializeComponent sets up is therefore in place before those stages. This method is
    ''' private and is not called anywhere else here, so dropping the Handles clause would mean
    ''' InitializeComponent never runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

End Class
