Namespace DB
''' <summary>
''' Representa uma coluna (campo) do SELECT do SQL
''' </summary>
''' <remarks></remarks>
Public Class DBField
    Inherits DBClause

    ''' <summary>
    ''' Expressão.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Expression]() As DBClause

    ''' <summary>
    ''' Nome do campo.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FieldName() As String

    ''' <summary>
    ''' Alias ou rótulo ("label") do campo.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Alias]() As String

    ''' <summary>
    ''' Função de agregação.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AggregateFunction() As AggregateFunction

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <param name="AFieldName">Nome do campo.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AFieldName As String, Optional ByVal AAlias As String = Nothing)
        Me.FieldName = AFieldName
        Me.[Alias] = AAlias
    End Sub

    ''' <summary>
    ''' Construtor alternativo.
    ''' </summary>
    ''' <param name="AExpression">Expressão.</param>
    ''' <param name="AAlias">Rótulo ("label") do campo.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AExpression As DBClause, Optional ByVal AAlias As String = Nothing)
        Me.Expression = AExpression
        Me.[Alias] = AAlias
    End Sub

    ''' <summary>
    ''' Construtor alternativo com uma função de agregação.
    ''' </summary>
    ''' <param name="AFieldName">Nome do campo.</param>
    ''' <param name="AFunction">Função de agregação.</param>
    ''' <param name="AAlias">Rótulo ("label") do campo.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AFieldName As String, ByVal AFunction As AggregateFunction, Optional ByVal AAlias As String = Nothing)
        Me.FieldName = AFieldName
        Me.[Alias] = AAlias
        Me.AggregateFunction = AFunction
    End Sub

    ''' <summary>
    ''' Retorna a cláusula como texto.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetText() As String
        ' Only a Nothing alias leaves out the AS suffix. The alias always comes after any
        ' aggregate wrapper, e.g. FieldName "Price", Sum, alias "Total" gives "SUM(Price) AS
        ' Total".
        Dim VALIAS As String = If(Me.[Alias] Is Nothing, String.Empty, " AS " & Me.[Alias])
        Dim VFMT As String = "{0}"
        Dim VNAME As String = Me.FieldName

        ' Verificação de expressão.
        If Not Me.Expression Is Nothing Then
            ' When an expression is set, FieldName is ignored and the expression text is used
            ' instead, wrapped in parentheses by default.
            VNAME = Me.Expression.GetText()
            VFMT = "({0})"
        End If

        ' Função de agregação.
        Select Case Me.AggregateFunction
            Case AggregateFunction.[Avg]
                VFMT = "AVG({0})"

            Case AggregateFunction.Count
                VFMT = "COUNT({0})"

            Case AggregateFunction.First
                VFMT = "FIRST({0})"

            Case AggregateFunction.Last
                VFMT = "LAST({0})"

            Case AggregateFunction.Max
                VFMT = "MAX({0})"

            Case AggregateFunction.Min
                VFMT = "MIN({0})"

            Case AggregateFunction.Sum
                VFMT = "SUM({0})"
        End Select

        ' Retornando valor.
        Return String.Format(VFMT, VNAME) & VALIAS
    End Function
End Class
End Namespace
