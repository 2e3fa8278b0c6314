Imports System.Text

Namespace DB
''' <summary>
''' Define uma série de condições do SQL
''' </summary>
''' <remarks></remarks>
Public Class DBCondition
    Inherits DBClause

    ''' <summary>
    ''' Tipo de operação lógica.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Operator]() As LogicOperator

    ''' <summary>
    ''' Condições para o SQL
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Conditions() As IList(Of DBClause)

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The list reference is fixed, but its contents can be changed through Conditions.
        Me.Conditions = New List(Of DBClause)()
    End Sub

    ''' <summary>
    ''' Construtor alternativo.
    ''' </summary>
    ''' <param name="ACondition">Condição inicial.</param>
    ''' <param name="AOperator">Operador lógico.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ACondition As DBClause, Optional ByVal AOperator As LogicOperator = LogicOperator.[And])
        Me.New()
        ' This condition's text starts with its operator, so it should not be the first item in a
        ' list that is joined without operators.
        Me.Operator = AOperator
        Me.Conditions.Add(ACondition)
    End Sub

    ''' <summary>
    ''' Retorna a cláusula como texto.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetText() As String
        Dim SB As New StringBuilder()
        Dim MoreThanOne As Boolean = Me.Conditions.Count > 1

        ' The operator is written before the group. With one condition the child text follows it
        ' directly.
        SB.Append(LogicOperatorToString(Me.Operator))

        ' Parentheses are added only when several conditions are grouped.
        If MoreThanOne Then SB.Append("(")

        For Each DC As DBClause In Me.Conditions
            SB.Append(DC.GetText())
        Next

        If MoreThanOne Then SB.Append(")")

        Return SB.ToString()
    End Function
End Class
End Namespace
