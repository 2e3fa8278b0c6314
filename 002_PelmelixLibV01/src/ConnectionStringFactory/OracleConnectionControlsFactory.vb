' Moves Oracle connection settings in both directions between a connection string and an
' OracleConnectionEntity panel, using the inherited parser. CreateControls is the only code here
' that assigns Control, so it must run before the other methods, which reach the panel through
' OracleControl.
Namespace ConnectionStringFactory
    Public Class OracleConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Public ReadOnly Property OracleControl() As Controls.OracleConnectionEntity
            Get
                Return Me.Control
            End Get
        End Property

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ClearControls()
            Me.OracleControl.ClearControls()
        End Sub

        Public Overrides Sub ConnectionStringToControls(AConnectionString As String)

            ' Assigning ConnectionString replaces every key the parser held, so the reads below
            ' see only the string passed in.
            With Me.ConnectionStringParser.DBConnectionStringBuilder
                .ConnectionString = AConnectionString

                Me.OracleControl.Server = .Item("Data Source")
                Me.OracleControl.User = .Item("User ID")
                Me.OracleControl.Password = Pelmelix.Lib.V01.Security.Crypt.Decrypt(.Item("Password"))
            End With

        End Sub

        Public Overrides Sub ControlsToConnectionString()

            ' The cast needs the inherited parser to be an OracleConnectionStringParser. Only the
            ' keys set here change, and any other key from the last string loaded stays.
            With CType(Me.ConnectionStringParser, OracleConnectionStringParser)
                .Server = Me.OracleControl.Server
                .User = Me.OracleControl.User
                ' The panel text is passed as is, because the parser's Password setter applies
                ' Security.Crypt.Encrypt.
                .Password = Me.OracleControl.Password
                .PersistSecurityInfo = True
            End With

        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.OracleConnectionEntity
        End Sub

    End Class
End Namespace
