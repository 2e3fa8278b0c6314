Namespace DB
''' <summary>
''' Define uma cláusula de junção para o SELECT no SQL
''' </summary>
''' <remarks></remarks>
Public Class DBJoinClause
    Inherits DBCondition

    ''' <summary>
    ''' Expressão (Funcionando apenas para o Oracle)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Expression]() As DBClause

    ''' <summary>
    ''' Tipo de JOIN.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property JoinType() As JoinType

    ''' <summary>
    ''' Tabela a direita.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RightTableName() As String

    ''' <summary>
    ''' Tabela a esquerda.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LeftTableName() As String

    ''' <summary>
    ''' Alias da tabela a direita.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RightTableAlias() As String
        Get
            ' With no explicit alias, the right table's own name acts as its alias, so join fields
            ' are qualified by the table name.
            Return If(Me.FRightTableAlias Is Nothing, Me.RightTableName, Me.FRightTableAlias)
        End Get
    End Property

    ''' <summary>
    ''' Alias da tabela a direita.
    ''' </summary>
    ''' <remarks></remarks>
    Private FRightTableAlias As String = Nothing

    ''' <summary>
    ''' Indica se deve ou não usar a expressão "AS" ao criar o alias da tabela.
    ''' </summary>
    ''' <remarks></remarks>
    Private FUseAliasKeyword As Boolean = (Not DBFactory.Provider("").Equals("System.Data.OracleClient") AndAlso Not DBFactory.Provider("").Equals("Oracle.ManagedDataAccess.Client") AndAlso Not DBFactory.Provider("").Equals("Oracle.DataAccess.Client"))

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Construtor alternativo.
    ''' </summary>
    ''' <param name="ARightTableName">Nome da tabela a direita.</param>
    ''' <param name="ALeftTableName">Nome da tabela a esquerda.</param>
    ''' <param name="AJoinType">Tipo de junção.</param>
    ''' <param name="ARightTableAlias">Alias para a tabela a direita.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ARightTableName As String, ByVal ALeftTableName As String, Optional ByVal AJoinType As JoinType = JoinType.Inner, Optional ByVal ARightTableAlias As String = Nothing)
        MyBase.New()
        ' The alias is stored apart from the name so that RightTableAlias can fall back to the
        ' name when the alias is Nothing.
        Me.FRightTableAlias = ARightTableAlias
        Me.LeftTableName = ALeftTableName
        Me.RightTableName = ARightTableName
        Me.JoinType = AJoinType
    End Sub

    ''' <summary>
    ''' Construtor alternativo.
    ''' </summary>
    ''' <param name="AExpression">Expressão a ser executada dentro do join.</param>
    ''' <param name="AExprAlias">Alias da expressão usada.</param>
    ''' <param name="ALeftTableName">Nome da tabela a esquerda.</param>
    ''' <param name="AJoinType">Tipo de junção.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AExpression As DBClause, ByVal AExprAlias As String, ByVal ALeftTableName As String, Optional ByVal AJoinType As JoinType = JoinType.Inner)
        MyBase.New()
        ' The expression form has no right table name, so the expression alias is the only
        ' qualifier for the right-hand fields.
        Me.FRightTableAlias = AExprAlias
        Me.LeftTableName = ALeftTableName
        Me.Expression = AExpression
        Me.JoinType = AJoinType
    End Sub

    ''' <summary>
    ''' Adiciona uma condição ao join.
    ''' </summary>
    ''' <param name="AField">Nome do campo (também usado para a tabela a direita).</param>
    ''' <param name="AOperator">Operador de comparação.</param>
    ''' <param name="ALogicOperator">Operador lógico.</param>
    ''' <returns>Referência para DBJoinClause.</returns>
    ''' <remarks></remarks>
    Public Function AddCondition(ByVal AField As String, Optional ByVal AOperator As CompareOperator = CompareOperator.[Equals], Optional ByVal ALogicOperator As LogicOperator = LogicOperator.[And]) As DBJoinClause
        ' The same field name is used on both sides. With right table "B" and left table "A",
        ' AddCondition("ID") compares B.ID with A.ID.
        Return Me.AddCondition(AField, Me.LeftTableName, AField, AOperator, ALogicOperator)
    End Function

    ''' <summary>
    ''' Adiciona uma condição ao join.
    ''' </summary>
    ''' <param name="AFieldLeft">Nome do campo a esquerda.</param>
    ''' <param name="AFieldRight">Nome do campo a direita.</param>
    ''' <param name="AOperator">Operador de comparação.</param>
    ''' <param name="ALogicOperator">Operador lógico.</param>
    ''' <returns>Referência para DBJoinClause.</returns>
    ''' <remarks></remarks>
    Public Function AddCondition(ByVal AFieldLeft As String, ByVal AFieldRight As String, Optional ByVal AOperator As CompareOperator = CompareOperator.[Equals], Optional ByVal ALogicOperator As LogicOperator = LogicOperator.[And]) As DBJoinClause
        Return Me.AddCondition(AFieldLeft, Me.LeftTableName, AFieldRight, AOperator, ALogicOperator)
    End Function

    ''' <summary>
    ''' Adiciona uma condição ao join.
    ''' </summary>
    ''' <param name="AFieldLeft">Nome do campo a esquerda.</param>
    ''' <param name="ATableLeft">Nome/Alias da tabela a esquerda.</param>
    ''' <param name="AFieldRight">Nome do campo a direita.</param>
    ''' <param name="AOperator">Operador de comparação.</param>
    ''' <param name="ALogicOperator">Operador lógico.</param>
    ''' <returns>Referência para DBJoinClause.</returns>
    ''' <remarks></remarks>
    Public Function AddCondition(ByVal AFieldLeft As String, ByVal ATableLeft As String, ByVal AFieldRight As String, Optional ByVal AOperator As CompareOperator = CompareOperator.[Equals], Optional ByVal ALogicOperator As LogicOperator = LogicOperator.[And]) As DBJoinClause
        ' The right-table field becomes the Left operand of the comparison, so the text reads
        ' right side first. Names are joined with "." and not quoted.
        Return Me.AddCondition(New DBField(Me.RightTableAlias & "." & AFieldRight), New DBField(ATableLeft & "." & AFieldLeft), AOperator, ALogicOperator)
    End Function

    ''' <summary>
    ''' Adiciona uma condição ao join.
    ''' </summary>
    ''' <param name="ALeft">Valor a esquerda.</param>
    ''' <param name="ARight">Valor a direita.</param>
    ''' <param name="AOperator">Operador de comparação.</param>
    ''' <param name="ALogicOperator">Operador lógico.</param>
    ''' <returns>Referência para DBJoinClause.</returns>
    ''' <remarks></remarks>
    Public Function AddCondition(ByVal ALeft As DBClause, ByVal ARight As DBClause, Optional ByVal AOperator As CompareOperator = CompareOperator.[Equals], Optional ByVal ALogicOperator As LogicOperator = LogicOperator.[And]) As DBJoinClause
        ' The first condition is stored bare, so its ALogicOperator is never emitted.
        Dim DC As DBClause = New DBCompare(ALeft, ARight, AOperator)

        If Me.Conditions.Count > 0 Then
            ' Each later condition is wrapped so that its text begins with the logic operator that
            ' links it to the previous one.
            DC = New DBCondition(DC, ALogicOperator)
        End If

        Me.Conditions.Add(DC)
        Return Me
    End Function

    ''' <summary>
    ''' Retorna a cláusula como texto.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetText() As String
        Dim SB As New System.Text.StringBuilder()

        ' JoinTypeToString supplies the text placed before " JOIN ".
        SB.Append(JoinTypeToString(Me.JoinType)).Append(" JOIN ")

        If Not Me.Expression Is Nothing Then
            SB.Append("(").Append(Me.Expression.GetText()).Append(")")
            ' This clears RightTableName on the object itself. The empty name then differs from
            ' any non-empty alias, so the alias is always appended after the parenthesised
            ' expression.
            Me.RightTableName = String.Empty
        Else
            SB.Append(Me.RightTableName)
        End If

        ' The alias is written only when it differs from the table name. FUseAliasKeyword is fixed
        ' when the object is created: a plain space is used for the three Oracle providers and "
        ' AS " for all others.
        If Not Me.RightTableName.Equals(Me.RightTableAlias) Then
            SB.Append(IIf(FUseAliasKeyword, " AS ", " ")).Append(Me.RightTableAlias)
        End If

        SB.Append(" ON ")

        ' Parentheses are added only when there are several conditions. Conditions are
        ' concatenated with no separator, because each one after the first carries its own
        ' operator.
        Dim MoreThanOne As Boolean = Me.Conditions.Count > 1

        ' Inicio.
        If MoreThanOne Then
            SB.Append("(")
        End If

        ' Campos.
        For Each CD As DBClause In Me.Conditions
            SB.Append(CD.GetText())
        Next

        ' fim.
        If MoreThanOne Then
            SB.Append(")")
        End If

        ' Resultado.
        Return SB.ToString()
    End Function
End Class
End Namespace
