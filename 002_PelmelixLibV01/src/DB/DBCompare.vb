Namespace DB
''' <summary>
''' Representa uma operação de comparação em cláusulas SQL
''' </summary>
''' <remarks></remarks>
Public Class DBCompare
    Inherits DBClause

    ''' <summary>
    ''' Primeiro argumento.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Left() As DBClause

    ''' <summary>
    ''' Segundo argumento.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Right() As DBClause

    ''' <summary>
    ''' Tipo de comparação.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Operator]() As CompareOperator

    ''' <summary>
    ''' Construtor vazio
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Vazio.
    End Sub

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <param name="ALeft">Argumento a esquerda.</param>
    ''' <param name="ARight">Argumento a direita.</param>
    ''' <param name="AOperator">Tipo de comparação.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ALeft As DBClause, ByVal ARight As DBClause, Optional ByVal AOperator As CompareOperator = CompareOperator.[Equals])
        Me.Left = ALeft
        Me.Right = ARight
        Me.Operator = AOperator
    End Sub

    ''' <summary>
    ''' Retorna a cláusula como texto.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetText() As String
        ' Left and Right must both be set; the empty constructor leaves them Nothing, and GetText
        ' then throws. The result is always parenthesised so that it can be nested inside
        ' conditions.
        Return "(" & Me.Left.GetText() & CompareOperatorToString(Me.Operator) & Me.Right.GetText & ")"
    End Function
End Class
End Namespace
