' Stand-in for FreeTextBoxControls.FreeTextBox, the rich-text editor control, which is not available
' for Mono. The pages only read and write its Text (HTML kept as text), so it is a multi-line TextBox:
' Text is posted back and kept across postbacks like any TextBox.

Namespace Global.FreeTextBoxControls

    Public Class FreeTextBox
        Inherits System.Web.UI.WebControls.TextBox

        Public Sub New()
            TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
            Rows = 10
            Columns = 80
        End Sub
    End Class

End Namespace
