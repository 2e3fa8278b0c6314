Imports System.Text

Namespace Formatter
Public Class FoneFormatter : Inherits FormatterBase
    Public Property FormatoFone As TipoFone
    Public Overrides Function Format(ByVal AObject As Object) As String
        ' Nothing and database nulls return an empty string here, so the Select below only sees
        ' real values.
        If AObject Is Nothing OrElse Convert.IsDBNull(AObject) Then Return String.Empty
        Dim strNumber As String = AObject.ToString

        Dim sb As New StringBuilder

        ' Expects digits only, at fixed positions. Internacional turns "1234567890123" into "+123
        ' (45) 6789-0123", and IncluiDDD turns "1234567890" into "(12) 3456-7890". Any other
        ' FormatoFone returns empty.
        Select Case FormatoFone
            Case TipoFone.Internacional
                ' Left, Mid and Right return whatever characters exist instead of throwing, so a
                ' shorter string still produces output with some parts short or empty.
                sb.Append("+" & Left(strNumber, 3) & " ")
                sb.Append("(" & Mid(strNumber, 4, 2) & ")")
                sb.Append(" " & Mid(strNumber, 6, 4) & "-")
                sb.Append(Right(strNumber, 4))

            Case TipoFone.IncluiDDD
                sb.Append("(" & Left(strNumber, 2) & ")")
                sb.Append(" " & Mid(strNumber, 3, 4) & "-")
                sb.Append(Right(strNumber, 4))

            ' Keeps only the first four and last four characters, so "12345678" becomes
            ' "1234-5678", and "123456789" becomes "1234-6789".
            Case TipoFone.SomenteNumero
                sb.Append(Left(strNumber, 4) & "-")
                sb.Append(Right(strNumber, 4))
        End Select

        Return sb.ToString()
    End Function
End Class
End Namespace
