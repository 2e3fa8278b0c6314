' Defines twelve preset period labels as constants, from today through the last twelve months and
' ending with Personalizado. ff exposes them as a list.
Namespace Helpers
Public Class Periodos
    Public Const HOJE As String = "Hoje"
    Public Const ULTIMOS_7_DIAS As String = "Últimos 7 dias"
    Public Const ULTIMOS_14_DIAS As String = "Últimos 14 dias"
    Public Const ESTE_MES As String = "Este mês"
    Public Const ULTIMOS_30_DIAS As String = "Últimos 30 dias"
    Public Const MES_PASSADO As String = "Mês passado"
    Public Const ULTIMOS_3_MESES As String = "Últimos 3 meses"
    Public Const ULTIMOS_6_MESES As String = "Últimos 6 meses"
    Public Const ESTE_ANO As String = "Este ano"
    Public Const ANO_PASSADO As String = "Ano passado"
    Public Const ULTIMOS_12_MESES As String = "Últimos 12 meses"
    Public Const PERSONALIZADO As String = "Personalizado"

    ''' <summary>
    ''' Returns a fresh list on each read in this fixed order, so callers can match a selected item
    ''' against the constants and may alter the list freely.
    ''' </summary>
    Public Shared ReadOnly Property ff() As List(Of String)
        Get
            Dim lList As New List(Of String)
            lList.Add(HOJE)
            lList.Add(ULTIMOS_7_DIAS)
            lList.Add(ULTIMOS_14_DIAS)
            lList.Add(ESTE_MES)
            lList.Add(ULTIMOS_30_DIAS)
            lList.Add(MES_PASSADO)
            lList.Add(ULTIMOS_3_MESES)
            lList.Add(ULTIMOS_6_MESES)
            lList.Add(ESTE_ANO)
            lList.Add(ANO_PASSADO)
            lList.Add(ULTIMOS_12_MESES)
            lList.Add(PERSONALIZADO)
            Return lList
        End Get
    End Property
End Class
End Namespace
