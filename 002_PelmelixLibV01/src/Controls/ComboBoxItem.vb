' Holds one combo box entry: the shown text, any value and an optional image. ToString returns
' Text, so the list displays the text.
Imports System.Drawing
Imports System.Drawing.Drawing2D


Namespace Controls
    Public Class ComboBoxItem

        Public Property Text As String
        Public Property Value As Object
        Public Property Image As Image

        Public Sub New(AText As String, AValue As Object, AImage As System.Drawing.Image)

            Text = AText
            Value = AValue
            Image = AImage

        End Sub

        Public Overrides Function ToString() As String

            Return Me.Text

        End Function

    End Class

End Namespace
