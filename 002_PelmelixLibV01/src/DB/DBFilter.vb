Namespace DB
''' <summary>
''' Representa um filtro de UPDATE, DELETE ou SELECT no SQL.
''' </summary>
''' <remarks></remarks>
Public Class DBFilter
    ''' <summary>
    ''' Devolve um ID por semente.
    ''' </summary>
    ''' <param name="ASeed">Semente.</param>
    ''' <returns>ID gerado.</returns>
    ''' <remarks></remarks>
    Public Function IDFromSeed(ByVal ASeed As UInt64) As String
        ' IDFromSeed writes the seed in base 36, using ParamParts as the digits with the most
        ' significant digit first. For example, 0 gives "0", 36 gives "10" and 37 gives "11".
        Dim Part As Decimal = Decimal.Remainder(ASeed, ParamParts.Length)
        ' CInt throws OverflowException once the quotient exceeds Integer.MaxValue.
        Dim Quotient As Integer = CInt(ASeed \ CULng(ParamParts.Length))

        ' A zero quotient means this is the leading digit, which ends the recursion.
        If Quotient = 0 Then
            Return ParamParts(Convert.ToInt32(Part))
        End If

        Return IDFromSeed(Quotient) & ParamParts(Convert.ToInt32(Part))
    End Function

    ''' <summary>
    ''' Semente usada para gerar IDs exclusivos.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ParamSeed As UInt64 = 0

    ''' <summary>
    ''' Fragmentos de construção dos ID.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ParamParts() As String = {"0", "1", "2", "3", _
            "4", "5", "6", "7", _
            "8", "9", "A", "B", _
            "C", "D", "E", "F", _
            "G", "H", "I", "J", _
            "K", "L", "M", "N", _
            "O", "P", "Q", "R", _
            "S", "T", "U", "V", _
            "W", "X", "Y", "Z"}

    ''' <summary>
    ''' Gera um ID de referência único.
    ''' </summary>
    ''' <returns>Referência única.</returns>
    ''' <remarks></remarks>
    Public Function GenerateID() As String
        ' Gerando o ID.
        Dim S_ID As String = IDFromSeed(ParamSeed)

        ' Incremento.
        ParamSeed += 1

        ' Resultado.
        Return "p_" & S_ID
    End Function

    ''' <summary>
    ''' ID de Referencia.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property [ID]() As String

    ''' <summary>
    ''' Campos filtrados.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FieldName() As String

    ''' <summary>
    ''' Valor de teste.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As Object

    ''' <summary>
    ''' SubConsulta.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SubSelect() As DBQueryBuilder

    ''' <summary>
    ''' Tipo de comparação.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CompareType() As CompareOperator

    ''' <summary>
    ''' Tipo de operação lógica.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogicOperator() As LogicOperator

    ''' <summary>
    ''' Lista de filtro.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Filters() As List(Of DBFilter)

    ''' <summary>
    ''' Construtor vazio.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' IDs come from a counter shared by every instance. The first filter gets "p_0" and the
        ' 37th gets "p_10".
        Me.ID = GenerateID()
    End Sub

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <param name="AFilters">Agrupamento de filtros.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ParamArray AFilters As DBFilter())
        Me.ID = GenerateID()
        ' Calling with no arguments resolves to the parameterless constructor, so Filters is set
        ' only when filters are passed.
        If Not AFilters Is Nothing Then Me.Filters = New List(Of DBFilter)(AFilters)
    End Sub

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <param name="AFieldName">Nome do campo.</param>
    ''' <param name="AValue">Valor de comparação.</param>
    ''' <param name="ACompareType">Tipo de comparação.</param>
    ''' <param name="ALogicOperator">Tipo de operação lógica.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AFieldName As String, ByVal AValue As Object, Optional ByVal ACompareType As CompareOperator = CompareOperator.[Equals], Optional ByVal ALogicOperator As LogicOperator = LogicOperator.[And])
        ' Chaining to New() makes sure the ID is generated exactly once. Leaf filters always get
        ' an empty Filters list.
        Me.New()
        Me.FieldName = AFieldName
        Me.Value = AValue
        Me.Filters = New List(Of DBFilter)()
        Me.CompareType = ACompareType
        Me.LogicOperator = ALogicOperator
    End Sub

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <param name="AFieldName">Nome do campo.</param>
    ''' <param name="ASubSelect">Consulta a ser executada dentro do filtro.</param>
    ''' <param name="ACompareType">Tipo de comparação.</param>
    ''' <param name="ALogicOperator">Tipo de operação lógica.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AFieldName As String, ByVal ASubSelect As DBQueryBuilder, Optional ByVal ACompareType As CompareOperator = CompareOperator.[Equals], Optional ByVal ALogicOperator As LogicOperator = LogicOperator.[And])
        ' Value stays Nothing here; the subquery takes its place in the comparison.
        Me.New()
        Me.FieldName = AFieldName
        Me.SubSelect = ASubSelect
        Me.Filters = New List(Of DBFilter)()
        Me.CompareType = ACompareType
        Me.LogicOperator = ALogicOperator
    End Sub
End Class
End Namespace
