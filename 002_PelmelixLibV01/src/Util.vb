''' <summary>
''' Two type-keyed lookups sharing one branch order: Integer, Decimal and Date get specific
''' handling, and any other type, Nothing included, falls through to string.
''' </summary>
Public Class Util

    ''' <summary>
    ''' Convert parses with the current culture and throws on malformed text; a Nothing string
    ''' yields zero or Date.MinValue.
    ''' </summary>
    Public Shared Function ConvertObject(AValor As String, AType As Type) As Object

        If AType Is GetType(Integer) Then
            Return Convert.ToInt32(AValor)
        ElseIf AType Is GetType(Decimal) Then
            Return Convert.ToDecimal(AValor)
        ElseIf AType Is GetType(Date) Then
            Return Convert.ToDateTime(AValor)
        Else
            Return AValor
        End If

    End Function

    ''' <summary>
    ''' Date maps to DbType.Date, not DbType.DateTime.
    ''' </summary>
    Public Shared Function GetDbType(AType As Type) As System.Data.DbType

        If AType Is GetType(Integer) Then
            Return System.Data.DbType.Int32
        ElseIf AType Is GetType(Decimal) Then
            Return System.Data.DbType.Decimal
        ElseIf AType Is GetType(Date) Then
            Return System.Data.DbType.Date
        Else
            Return System.Data.DbType.String
        End If

    End Function

End Class
