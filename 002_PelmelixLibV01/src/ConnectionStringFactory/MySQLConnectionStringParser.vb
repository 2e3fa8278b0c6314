' Exposes the MySQL keys of the inherited connection string builder as typed properties, each
' reading or writing one key by name. Password is the only value transformed on the way in, so a
' connection string built here holds the encrypted form and any reader of Password must decrypt
' it. The two Boolean properties check ContainsKey and wrap the read in Try, so an absent or
' unreadable key yields False instead of an error.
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

                        ' A value parsed from a connection string comes back as text, which the
                        ' first test matches. The second, late-bound comparison also accepts a
                        ' Boolean, such as the one the setter stores. Text such as "yes" fails the
                        ' conversion, and the Catch turns that error into False.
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

                ' IIf returns Object, so the key receives a boxed Boolean rather than the text
                ' "True".
                DBConnectionStringBuilder("Respect Binary Flags") = IIf(value, True, False)

            End Set

        End Property

        Public Property UseWebDB() As Boolean

            Get
                Try

                    If DBConnectionStringBuilder.ContainsKey("commandinterceptors") Then

                        ' A key that is present but blank or whitespace counts as off, so only a
                        ' non-blank interceptor entry turns the property on.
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

                    ' Turning the property on writes a fixed type and assembly name, which
                    ' replaces any interceptor already set under this key.
                    DBConnectionStringBuilder("commandinterceptors") = "Pelmelix.MySql.Interceptor, Pelmelix.MySql.Interceptor"

                Else

                    ' Turning it off removes the key rather than blanking it, and any failure
                    ' during removal is swallowed.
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
End Namespace
