' Moves Firebird settings between a FirebirdConnectionEntity panel and a
' FirebirdConnectionStringParser, using the keys ServerType, Database, User and Password.
' ConnectionStringToControls parses the text into the parser's builder and fills the panel.
' ControlsToConnectionString writes the panel back through the parser's typed properties.
Namespace ConnectionStringFactory
    Public Class FirebirdConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ConnectionStringToControls(ByVal AConnectionString As String)
            With Me.ConnectionStringParser.DBConnectionStringBuilder
                .ConnectionString = AConnectionString
                ' CInt converts the stored ServerType, so text such as "1" becomes 1. Text that is
                ' not a number throws InvalidCastException.
                DirectCast(Me.Control, Controls.FirebirdConnectionEntity).ServerType = CInt(.Item("ServerType"))
                DirectCast(Me.Control, Controls.FirebirdConnectionEntity).Database = CStr(.Item("Database"))
                DirectCast(Me.Control, Controls.FirebirdConnectionEntity).User = CStr(.Item("User"))
                ' The password is read through Crypt.Decrypt to match the Crypt.Encrypt in the parser's
                ' Password setter.
                DirectCast(Me.Control, Controls.FirebirdConnectionEntity).Password = Security.Crypt.Decrypt(CStr(.Item("Password")))
            End With
        End Sub

        Public Overrides Sub ControlsToConnectionString()
            With CType(Me.ConnectionStringParser, FirebirdConnectionStringParser)
                ' The panel's integer goes back as text, so 1 is stored as "1", the same form that
                ' the load path converts with CInt.
                .ServerType = CStr(DirectCast(Me.Control, Controls.FirebirdConnectionEntity).ServerType)
                ' The parser's DataBase key differs from the "Database" read above only in case,
                ' and builder keys ignore case, so both reach one entry.
                .DataBase = DirectCast(Me.Control, Controls.FirebirdConnectionEntity).Database
                .User = DirectCast(Me.Control, Controls.FirebirdConnectionEntity).User
                .Password = DirectCast(Me.Control, Controls.FirebirdConnectionEntity).Password
            End With
        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.FirebirdConnectionEntity()
        End Sub

        Public Overrides Sub ClearControls()
            DirectCast(Me.Control, Controls.FirebirdConnectionEntity).ClearControls()
        End Sub
    End Class
End Namespace
