' Adds a narrow text box named "TextBox1" to each DataGrid row, disabled and grey at first. When
' its text changes, it turns red for non-numeric input and light for numeric input. If the row's
' "CheckBox1" is unticked, it is greyed and emptied instead.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class DynamicServiceRequestTextBoxTemplate
    Implements System.Web.UI.ITemplate


    Public Sub InstantiateIn(ByVal container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn

        Dim textbox1 As New TextBox
        ' AutoPostBack stays off, so TextChanged runs only on the next postback, such as one
        ' raised by the row's check box.
        AddHandler textbox1.TextChanged, AddressOf CheckQuantity

        textbox1.ID = "TextBox1"
        textbox1.Width = Web.UI.WebControls.Unit.Pixel(40)
        ' The box starts disabled and is turned on only by the check box handler.
        textbox1.Enabled = False
        textbox1.BackColor = Drawing.Color.Gainsboro
        container.Controls.Add(textbox1)

    End Sub

    Public Sub CheckQuantity(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim textbox1 As TextBox = CType(sender, TextBox)
        Dim container As DataGridItem = CType(textbox1.NamingContainer, DataGridItem)
        Dim checkbox1 As CheckBox = TryCast(container.FindControl("CheckBox1"), CheckBox)


        ' IsNumeric gives False for empty text, so an empty box also turns Tomato. For example,
        ' "12" becomes WhiteSmoke and "abc" becomes Tomato.
        If Not IsNumeric(textbox1.Text) Then
            textbox1.BackColor = Drawing.Color.Tomato
        Else
            textbox1.BackColor = Drawing.Color.WhiteSmoke
        End If


        ' This runs after the numeric check, so an unticked row always ends up grey and empty,
        ' whatever colour was set above.
        If checkbox1 IsNot Nothing Then

            If checkbox1.Checked = False Then
                textbox1.BackColor = Drawing.Color.Gainsboro
                textbox1.Text = ""
            End If

        End If

    End Sub

    Public Sub BindTextBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim textbox1 As TextBox = CType(sender, TextBox)
        Dim container As DataGridItem = CType(textbox1.NamingContainer, DataGridItem)


    End Sub

End Class
