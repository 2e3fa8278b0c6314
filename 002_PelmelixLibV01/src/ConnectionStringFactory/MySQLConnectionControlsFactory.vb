' Moves MySQL settings between a MySQLConnectionEntity panel and a MySQLConnectionStringParser.
' Loading parses the text into the parser's builder, copies server, database, user, port and the
' decrypted password to the panel, then derives two flags from optional keys. Saving writes all
' seven panel values back through the parser's typed properties.
Namespace ConnectionStringFactory
    Public Class MySQLConnectionControlsFactory
        Inherits ConnectionControlsFactory
        Public Sub New(ByVal AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ConnectionStringToControls(ByVal AConnectionString As String)
            With Me.ConnectionStringParser.DBConnectionStringBuilder
                .ConnectionString = AConnectionString
                DirectCast(Me.Control, Controls.MySQLConnectionEntity).Server = CStr(.Item("Server"))
                DirectCast(Me.Control, Controls.MySQLConnectionEntity).Database = CStr(.Item("Database"))
                DirectCast(Me.Control, Controls.MySQLConnectionEntity).User = CStr(.Item("User"))
                ' CStr turns whatever type the builder holds for Port into text for the panel, so
                ' a number 3306 becomes "3306".
                DirectCast(Me.Control, Controls.MySQLConnectionEntity).Port = CStr(.Item("Port"))
                ' The panel gets Crypt.Decrypt of the stored value, the counterpart of Crypt.Encrypt in
                ' the parser's Password setter.
                DirectCast(Me.Control, Controls.MySQLConnectionEntity).Password = Security.Crypt.Decrypt(CStr(.Item("Password")))
                ' Only the two flag reads are guarded. An error in them leaves the five plain
                ' values already on the panel, and the Catch sets both flags False.
                Try
                    If .ContainsKey("Respect Binary Flags") Then
                        Dim LBooleanResult As Object
                        ' The first test matches a stored True value and the second the exact text
                        ' "True". OrElse skips the text test once the first test succeeds, and a
                        ' comparison that throws goes to the Catch.
                        LBooleanResult = .Item("Respect Binary Flags") = True OrElse _
                                         .Item("Respect Binary Flags").Equals("True")
                        DirectCast(Me.Control, Controls.MySQLConnectionEntity).RespectBinaryFlags = CBool(LBooleanResult)
                    Else
                        DirectCast(Me.Control, Controls.MySQLConnectionEntity).RespectBinaryFlags = False
                    End If
                    ' UseWebDB is True when commandinterceptors holds non-blank text, so " " or
                    ' Nothing gives False.
                    If .ContainsKey("commandinterceptors") Then
                        Dim LCommandInterceptors As Object
                        LCommandInterceptors = .Item("commandinterceptors")
                        If LCommandInterceptors IsNot Nothing Then
                            DirectCast(Me.Control, Controls.MySQLConnectionEntity).UseWebDB = LCommandInterceptors.ToString.Trim.Length > 0
                        Else
                            DirectCast(Me.Control, Controls.MySQLConnectionEntity).UseWebDB = False
                        End If

                    Else
                        DirectCast(Me.Control, Controls.MySQLConnectionEntity).UseWebDB = False
                    End If

                Catch
                    ' Both flags are reset here, so an error while reading commandinterceptors
                    ' also clears a RespectBinaryFlags already set True above.
                    DirectCast(Me.Control, Controls.MySQLConnectionEntity).RespectBinaryFlags = False
                    DirectCast(Me.Control, Controls.MySQLConnectionEntity).UseWebDB = False
                End Try

            End With
        End Sub

        Public Overrides Sub ControlsToConnectionString()
            ' CType fails with InvalidCastException unless the parser built for this provider name
            ' is a MySQLConnectionStringParser.
            With CType(Me.ConnectionStringParser, MySQLConnectionStringParser)
                .Server = DirectCast(Me.Control, Controls.MySQLConnectionEntity).Server
                .DataBase = DirectCast(Me.Control, Controls.MySQLConnectionEntity).Database
                .User = DirectCast(Me.Control, Controls.MySQLConnectionEntity).User
                .Password = DirectCast(Me.Control, Controls.MySQLConnectionEntity).Password
                .RespectBinaryFlags = DirectCast(Me.Control, Controls.MySQLConnectionEntity).RespectBinaryFlags
                .UseWebDB = DirectCast(Me.Control, Controls.MySQLConnectionEntity).UseWebDB
                .Port = DirectCast(Me.Control, Controls.MySQLConnectionEntity).Port
            End With
        End Sub

        Public Overrides Sub CreateControls()
            ' This runs from the base constructor, so every other method here can cast Control to
            ' MySQLConnectionEntity.
            Me.Control = New Controls.MySQLConnectionEntity()
        End Sub

        Public Overrides Sub ClearControls()
            DirectCast(Me.Control, Controls.MySQLConnectionEntity).ClearControls()
        End Sub
    End Class
End Namespace
