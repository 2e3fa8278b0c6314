' Copies the server, database, user and password between a SQL Server connection string and a
' SQLServerConnectionEntity panel. Every method casts Control to that panel, so CreateControls
' must run before the others.
Namespace ConnectionStringFactory
    Public Class SQLServerConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ClearControls()
            CType(Me.Control, Controls.SQLServerConnectionEntity).ClearControls()
        End Sub

        Public Overrides Sub ConnectionStringToControls(AConnectionString As String)

            With Me.ConnectionStringParser.DBConnectionStringBuilder

                ' Loading replaces all keys the parser held before the four fields are read. Data
                ' Source fills Server and Initial Catalog fills Database.
                .ConnectionString = AConnectionString

                CType(Me.Control, Controls.SQLServerConnectionEntity).Server = .Item("Data Source")
                CType(Me.Control, Controls.SQLServerConnectionEntity).Database = .Item("Initial Catalog")
                CType(Me.Control, Controls.SQLServerConnectionEntity).User = .Item("User ID")
                ' Only the password is transformed: the stored text is decrypted so the panel
                ' shows plain text.
                CType(Me.Control, Controls.SQLServerConnectionEntity).Password = Pelmelix.Lib.V01.Security.Crypt.Decrypt(.Item("Password"))

            End With

        End Sub

        Public Overrides Sub ControlsToConnectionString()

            ' Only these four keys are written back, and any other key from the last string loaded
            ' is kept.
            With CType(Me.ConnectionStringParser, SQLServerConnectionStringParser)
                .Server = CType(Me.Control, Controls.SQLServerConnectionEntity).Server
                .Database = CType(Me.Control, Controls.SQLServerConnectionEntity).Database
                .User = CType(Me.Control, Controls.SQLServerConnectionEntity).User
                .Password = CType(Me.Control, Controls.SQLServerConnectionEntity).Password
            End With

        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.SQLServerConnectionEntity
        End Sub

    End Class
End Namespace
