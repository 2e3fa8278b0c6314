' Moves connection settings for the System.Data.OleDb provider between an AccessConnectionEntity
' panel and the parser that the base constructor builds. ConnectionStringToControls loads text
' into the parser's builder and copies four keys to the panel. ControlsToConnectionString copies
' the panel back through the parser's typed properties, and the Password setter there encrypts the
' value.
Namespace ConnectionStringFactory
    Public Class AccessConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ConnectionStringToControls(ByVal AConnectionString As String)
            With Me.ConnectionStringParser.DBConnectionStringBuilder
                ' Assigning ConnectionString replaces every key in the builder, so values from an
                ' earlier load are dropped. Keys match without regard to case, so "Data source"
                ' also finds "Data Source".
                .ConnectionString = AConnectionString
                DirectCast(Me.Control, Controls.AccessConnectionEntity).Provider = CStr(.Item("Provider"))
                DirectCast(Me.Control, Controls.AccessConnectionEntity).Datasource = CStr(.Item("Data source"))
                DirectCast(Me.Control, Controls.AccessConnectionEntity).User = CStr(.Item("User ID"))
                ' The panel gets Crypt.Decrypt of the stored value, while the parser's Password
                ' setter stores Crypt.Encrypt of the panel value. These two calls must stay paired.
                DirectCast(Me.Control, Controls.AccessConnectionEntity).Password = Security.Crypt.Decrypt(CStr(.Item("Password")))
            End With
        End Sub

        Public Overrides Sub ControlsToConnectionString()
            ' Keys already in the builder but not shown on the panel, such as those from an
            ' earlier load, keep their values.
            With CType(Me.ConnectionStringParser, AccessConnectionStringParser)
                .Datasource = DirectCast(Me.Control, Controls.AccessConnectionEntity).Datasource
                .Provider = DirectCast(Me.Control, Controls.AccessConnectionEntity).Provider
                .User = DirectCast(Me.Control, Controls.AccessConnectionEntity).User
                .Password = DirectCast(Me.Control, Controls.AccessConnectionEntity).Password
            End With
        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.AccessConnectionEntity()
        End Sub

        Public Overrides Sub ClearControls()
            DirectCast(Me.Control, Controls.AccessConnectionEntity).ClearControls()
        End Sub
    End Class
End Namespace
