Namespace ConnectionStringFactory
    ''' <summary>
    ''' Maps MySQL connection string keys to properties. The Password setter passes the value
    ''' through Security.Crypt.Encrypt, while the getter returns the stored text unchanged.
    ''' </summary>
    Public Class MySQLConnectionStringParser
        Inherits ConnectionStringParserFactory

#Region "Implementations"

        Public Overrides Property Password() As String

            Get

                Return DBConnectionStringBuilder("Password")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        Public Property Server() As String

            Get

                Return DBConnectionStringBuilder("Server")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Server") = value

            End Set

        End Property

        Public Property Port() As String

            Get

                Return DBConnectionStringBuilder("Port")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Port") = value

            End Set

        End Property

        Public Property DataBase() As String

            Get

                Return DBConnectionStringBuilder("DataBase")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("DataBase") = value

            End Set

        End Property

        Public Property User() As String

            Get

                Return DBConnectionStringBuilder("User")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("User") = value

            End Set

        End Property

        Public Property RespectBinaryFlags() As Boolean

            Get
                Try

                    If DBConnectionStringBuilder.ContainsKey("Respect Binary Flags") Then

                        ' The stored value may be the string "True" or a Boolean. Any value that
                        ' cannot be compared ends in the Catch and reads as False.
                        Return DBConnectionStringBuilder("Respect Binary Flags").Equals("True") _
                               OrElse DBConnectionStringBuilder("Respect Binary Flags") = True

                    Else

                        Return False

                    End If
                Catch ex As Exception

                    Return False

                End Try
            End Get

            Set(ByVal value As Boolean)

                ' Stores a Boolean, which the getter's second comparison accepts.
                DBConnectionStringBuilder("Respect Binary Flags") = IIf(value, True, False)

            End Set

        End Property

        Public Property UseWebDB() As Boolean

            Get
                Try

                    ' The mode is on only when the interceptor key holds non-blank text. A key
                    ' holding only spaces reads as False.
                    If DBConnectionStringBuilder.ContainsKey("commandinterceptors") Then

                        Return Not String.IsNullOrEmpty(DBConnectionStringBuilder("commandinterceptors").ToString.Trim)

                    Else

                        Return False

                    End If
                Catch ex As Exception

                    Return False

                End Try
            End Get

            Set(ByVal value As Boolean)

                If value Then

                    DBConnectionStringBuilder("commandinterceptors") = "Pelmelix.MySql.Interceptor, Pelmelix.MySql.Interceptor"

                Else

                    ' Turning the mode off removes the key entirely, and any failure while
                    ' removing it is ignored.
                    Try

                        If DBConnectionStringBuilder.ContainsKey("commandinterceptors") Then

                            DBConnectionStringBuilder.Remove("commandinterceptors")

                        End If
                    Catch

                    End Try

                End If

            End Set

        End Property

#End Region

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class

    ''' <summary>
    ''' Fills an Oracle panel from a connection string and writes it back through
    ''' OracleConnectionStringParser.
    ''' </summary>
    Public Class OracleConnectionControlsFactory
        Inherits ConnectionControlsFactory

        ''' <summary>
        ''' Returns Control as an Oracle panel. The conversion fails if Control holds another type.
        ''' </summary>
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

            ' Assigning ConnectionString replaces every key in the shared builder, so it must come
            ' before the reads below. Unlike RespectBinaryFlags, these reads have no ContainsKey
            ' check.
            With Me.ConnectionStringParser.DBConnectionStringBuilder
                .ConnectionString = AConnectionString

                Me.OracleControl.Server = .Item("Data Source")
                Me.OracleControl.User = .Item("User ID")
                ' The stored password is passed through Crypt.Decrypt before it reaches the panel.
                Me.OracleControl.Password = Pelmelix.Lib.V01.Security.Crypt.Decrypt(.Item("Password"))
            End With

        End Sub

        Public Overrides Sub ControlsToConnectionString()

            ' Only these keys are written. Any other key loaded by ConnectionStringToControls
            ' stays in the builder.
            With CType(Me.ConnectionStringParser, OracleConnectionStringParser)
                .Server = Me.OracleControl.Server
                .User = Me.OracleControl.User
                ' The panel text is passed as is, because the parser's Password setter applies
                ' Security.Crypt.Encrypt.
                .Password = Me.OracleControl.Password
                ' Oracle is the only provider here that sets Persist Security Info, and it is
                ' always True.
                .PersistSecurityInfo = True
            End With

        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.OracleConnectionEntity
        End Sub

    End Class

    Public Class OracleConnectionStringParser
        Inherits ConnectionStringParserFactory

        Public Property Server() As String

            Get
                Return DBConnectionStringBuilder("Data Source")
            End Get

            Set(ByVal value As String)
                DBConnectionStringBuilder("Data Source") = value
            End Set

        End Property

        Public Property User() As String

            Get
                Return DBConnectionStringBuilder("User ID")
            End Get

            Set(ByVal value As String)
                DBConnectionStringBuilder("User ID") = value
            End Set

        End Property

        Public Property PersistSecurityInfo() As Boolean

            Get
                ' No ContainsKey check or Try guards this read, unlike RespectBinaryFlags.
                Return DBConnectionStringBuilder("Persist Security Info")
            End Get

            Set(ByVal value As Boolean)
                DBConnectionStringBuilder("Persist Security Info") = value
            End Set

        End Property

        Public Overrides Property Password() As String

            Get

                ' Unlike the other parsers, this getter also passes the stored value through
                ' Security.Crypt.Encrypt.
                Return Security.Crypt.Encrypt(DBConnectionStringBuilder("Password"))

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class

    ''' <summary>
    ''' SQL Server CE panel. The database is kept under the Data Source key, and there is no server
    ''' or user field.
    ''' </summary>
    Public Class SQLServerCEConnectionControlsFactory
        Inherits ConnectionControlsFactory

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

        Public Overrides Sub ClearControls()
            ' Each access casts Control to the CE panel. The cast fails if Control holds another
            ' type.
            CType(Me.Control, Controls.SQLServerCEConnectionEntity).ClearControls()
        End Sub

        Public Overrides Sub ConnectionStringToControls(AConnectionString As String)

            With Me.ConnectionStringParser.DBConnectionStringBuilder
                .ConnectionString = AConnectionString

                ' These reads run only after the new ConnectionString has replaced the builder's
                ' keys.
                CType(Me.Control, Controls.SQLServerCEConnectionEntity).Database = .Item("Data Source")
                CType(Me.Control, Controls.SQLServerCEConnectionEntity).Password = Pelmelix.Lib.V01.Security.Crypt.Decrypt(.Item("Password"))
            End With

        End Sub

        Public Overrides Sub ControlsToConnectionString()

            With CType(Me.ConnectionStringParser, SQLServerCEConnectionStringParser)
                .Database = CType(Me.Control, Controls.SQLServerCEConnectionEntity).Database
                .Password = CType(Me.Control, Controls.SQLServerCEConnectionEntity).Password
            End With

        End Sub

        Public Overrides Sub CreateControls()
            Me.Control = New Controls.SQLServerCEConnectionEntity
        End Sub

    End Class

    Public Class SQLServerCEConnectionStringParser
        Inherits ConnectionStringParserFactory

        Public Overrides Property Password() As String

            Get

                Return DBConnectionStringBuilder("Password")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        ''' <summary>
        ''' For CE the database is the Data Source key, the same key that SQL Server and Oracle use
        ''' for the server.
        ''' </summary>
        Public Property Database() As String

            Get

                Return DBConnectionStringBuilder("Data Source")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Data Source") = value

            End Set

        End Property

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class

    ''' <summary>
    ''' SQL Server panel. Server maps to Data Source, database to Initial Catalog and user to User
    ''' ID.
    ''' </summary>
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

                ' Must be assigned before the reads below, since it replaces all keys in the
                ' shared builder.
                .ConnectionString = AConnectionString

                CType(Me.Control, Controls.SQLServerConnectionEntity).Server = .Item("Data Source")
                CType(Me.Control, Controls.SQLServerConnectionEntity).Database = .Item("Initial Catalog")
                CType(Me.Control, Controls.SQLServerConnectionEntity).User = .Item("User ID")
                CType(Me.Control, Controls.SQLServerConnectionEntity).Password = Pelmelix.Lib.V01.Security.Crypt.Decrypt(.Item("Password"))

            End With

        End Sub

        Public Overrides Sub ControlsToConnectionString()

            ' Keys not set here, such as any extra options in the loaded string, are left as they
            ' were.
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

    ''' <summary>
    ''' The Password getter returns the stored text unchanged, while the setter applies
    ''' Security.Crypt.Encrypt.
    ''' </summary>
    Public Class SQLServerConnectionStringParser
        Inherits ConnectionStringParserFactory

        Public Overrides Property Password() As String

            Get

                Return DBConnectionStringBuilder("Password")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Password") = Security.Crypt.Encrypt(value)

            End Set

        End Property

        Public Property Server() As String

            Get

                Return DBConnectionStringBuilder("Data Source")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Data Source") = value

            End Set

        End Property

        Public Property Database() As String

            Get

                Return DBConnectionStringBuilder("Initial Catalog")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("Initial Catalog") = value

            End Set

        End Property

        Public Property User() As String

            Get

                Return DBConnectionStringBuilder("User ID")

            End Get

            Set(ByVal value As String)

                DBConnectionStringBuilder("User ID") = value

            End Set

        End Property

        Sub New(AProviderName As String)
            MyBase.New(AProviderName)
        End Sub

    End Class

End Namespace
