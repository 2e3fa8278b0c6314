' Moves settings for the FirebirdSql.Data.FirebirdClient provider between a
' FirebirdClientConnectionEntity panel and the parser that the base constructor builds. Loading
' parses the text into the parser's builder and copies data source, initial catalog, user id and
' the decrypted password to the panel. Saving writes the panel back through the parser's typed
' properties.
Namespace ConnectionStringFactory
    Public Class FirebirdClientConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ConnectionStringToControls(ByVal AConnectionString As String)
            With Me.ConnectionStringParser.DBConnectionStringBuilder
                ' This replaces every key in the builder, including the character set and collate
                ' that the parser's constructor set, when the loaded text does not contain them.
                .ConnectionString = AConnectionString
                DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).DataSource = CStr(.Item("data source"))
                DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).InitialCatalog = CStr(.Item("initial catalog"))
                DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).UserId = CStr(.Item("user id"))
                ' This pairs with Crypt.Encrypt in the parser's Password setter, so the panel always
                ' holds the value after Crypt.Decrypt.
                DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).Password = Security.Crypt.Decrypt(CStr(.Item("password")))
            End With
        End Sub

        Public Overrides Sub ControlsToConnectionString()
            ' CType fails with InvalidCastException unless the parser built for this provider name
            ' is a FirebirdClientConnectionStringParser.
            With CType(Me.ConnectionStringParser, FirebirdClientConnectionStringParser)
                .DataSource = DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).DataSource
                .InitialCatalog = DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).InitialCatalog
                .UserId = DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).UserId
                .Password = DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).Password
            End With
        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.FirebirdClientConnectionEntity()
        End Sub

        Public Overrides Sub ClearControls()
            DirectCast(Me.Control, Controls.FirebirdClientConnectionEntity).ClearControls()
        End Sub
    End Class
End Namespace
