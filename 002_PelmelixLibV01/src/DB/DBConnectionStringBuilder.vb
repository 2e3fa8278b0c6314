' Asks the provider factory returned by DBFactory.Instance("") for a connection string builder of
' that provider's type.
Imports System.Data.Common

Namespace DB
  Public Class DBConnectionStringBuilder
    Public Shared Function newConnectionStringBuilder() As System.Data.Common.DbConnectionStringBuilder
      Dim AFactory As DbProviderFactory = DBFactory.Instance("")
      Return AFactory.CreateConnectionStringBuilder()
    End Function
  End Class
End Namespace
