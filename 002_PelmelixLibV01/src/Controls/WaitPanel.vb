' Panel that builds its designed layout and lets BackColor be transparent.
Namespace Controls
    Public Class WaitPanel

        Public Sub New()

            InitializeComponent()

            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        End Sub

    End Class
End Namespace
