' Copies a SQL Server CE data source and password between a connection string and a
' SQLServerCEConnectionEntity panel. Every method casts Control to that panel type, so
' CreateControls must have run first.
Namespace ConnectionStringFactory
    Public Class SQLServerCEConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ClearControls()
            CType(Me.Control, Controls.SQLServerCEConnectionEntity).ClearControls()
        End Sub

        Public Overrides Sub ConnectionStringToControls(AConnectionString As String)

            With Me.ConnectionStringParser.DBConnectionStringBuilder
                .ConnectionString = AConnectionString

                ' The panel's Database field is filled from the Data Source key, the same key that
                ' SQLServerCEConnectionStringParser.Database writes.
                CType(Me.Control, Controls.SQLServerCEConnectionEntity).Database = .Item("Data Source")
                CType(Me.Control, Controls.SQLServerCEConnectionEntity).Password = Pelmelix.Lib.V01.Security.Crypt.Decrypt(.Item("Password"))
            End With

        End Sub

        Public Overrides Sub ControlsToConnectionString()

            With CType(Me.ConnectionStringParser, SQLServerCEConnectionStringParser)
                .Database = CType(Me.Control, Controls.SQLServerCEConnectionEntity).Database
                ' Plain panel text goes in, and the parser's Password setter encrypts it, matching
                ' the Decrypt in ConnectionStringToControls.
                .Password = CType(Me.Control, Controls.SQLServerCEConnectionEntity).Password
            End With

        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.SQLServerCEConnectionEntity
        End Sub

    End Class
End Namespace
