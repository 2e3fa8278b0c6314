Namespace DB
''' <summary>
''' Representa uma cláusula de ordenação do SELECT no SQL.
''' </summary>
''' <remarks></remarks>
Public Class DBSort
    ''' <summary>
    ''' Nome do campo.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FieldName() As String

    ''' <summary>
    ''' Indica se deve ordernar de forma descendente.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Desc() As Boolean

    ''' <summary>
    ''' Construtor básico.
    ''' </summary>
    ''' <param name="AFieldName">Nome do campo na tabela ou no resultado do SELECT.</param>
    ''' <param name="ADesc">Indica se deve ordernar de forma descendente.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal AFieldName As String, Optional ByVal ADesc As Boolean = False)
        ' The name is used as given, so it can be a table column or an alias from the SELECT.
        Me.FieldName = AFieldName
        ' False, the default, means ascending order.
        Me.Desc = ADesc
    End Sub
End Class
End Namespace
