' Adds an auto-postback check box to each DataGrid row that uses this template. When the box is
' ticked or cleared, the handler finds the "TextBox1" control in the same row and turns it on with
' a light background, or turns it off, greys it and empties it. That control name matches the one
' the text box template creates.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class DynamicServiceRequestCheckBoxTemplate
    Implements System.Web.UI.ITemplate

    Public Sub InstantiateIn(ByVal container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn

        Dim checkBox1 As New CheckBox
        AddHandler checkBox1.CheckedChanged, AddressOf OnCheckedChanged

        checkBox1.ID = "CheckBox1"
        ' AutoPostBack posts back as soon as the box is toggled, so the row's text box changes
        ' state without waiting for another submit.
        checkBox1.AutoPostBack = True
        container.Controls.Add(checkBox1)

    End Sub

    Public Sub BindCheckBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim checkbox1 As CheckBox = CType(sender, CheckBox)
        Dim container As DataGridItem = CType(checkbox1.NamingContainer, DataGridItem)

        If container.DataItem("Status").ToString = "Ordered" Then

        End If

    End Sub

    Private Sub OnCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim checkbox1 As CheckBox = CType(sender, CheckBox)
        ' NamingContainer is the row itself, so FindControl searches only this row's controls and
        ' never touches another row's text box.
        Dim container As DataGridItem = CType(checkbox1.NamingContainer, DataGridItem)
        Dim quantity As TextBox = TryCast(container.FindControl("TextBox1"), TextBox)

        If quantity IsNot Nothing Then

            If checkbox1.Checked = True Then
                quantity.Enabled = True
                quantity.BackColor = Drawing.Color.WhiteSmoke
            Else
                quantity.Enabled = False
                quantity.BackColor = Drawing.Color.Gainsboro
                ' Emptying the text means an unticked row keeps no leftover quantity.
                quantity.Text = ""
            End If

        End If

    End Sub

End Class
