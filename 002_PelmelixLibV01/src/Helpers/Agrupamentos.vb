' Maps the seven grouping labels to AgrupamentoEnum values and back. Tipos lists the same labels
' in order from daily to annual, so any item taken from it is accepted by GetEnumType.
Namespace Helpers
Public Class Agrupamentos
    Public Const DIARIO As String = "Diário"
    Public Const SEMANAL As String = "Semanal"
    Public Const QUINZENAL As String = "Quinzenal"
    Public Const MENSAL As String = "Mensal"
    Public Const TRIMESTRAL As String = "Trimestral"
    Public Const SEMESTRAL As String = "Semestral"
    Public Const ANUAL As String = "Anual"

    ''' <summary>
    ''' Builds a new list on every read, so a caller can modify it without affecting others.
    ''' </summary>
    Public Shared ReadOnly Property Tipos() As List(Of String)
        Get
            Dim lList As New List(Of String)
            lList.Add(DIARIO)
            lList.Add(SEMANAL)
            lList.Add(QUINZENAL)
            lList.Add(MENSAL)
            lList.Add(TRIMESTRAL)
            lList.Add(SEMESTRAL)
            lList.Add(ANUAL)
            Return lList
        End Get
    End Property
    ''' <summary>
    ''' For the seven labels this is the exact inverse of GetEnumDes.
    ''' </summary>
    Public Shared Function GetEnumType(ByVal ATipo As String) As AgrupamentoEnum
        Select Case ATipo
            Case DIARIO
                Return AgrupamentoEnum.DIARIO
            Case SEMANAL
                Return AgrupamentoEnum.SEMANAL
            Case QUINZENAL
                Return AgrupamentoEnum.QUINZENAL
            Case MENSAL
                Return AgrupamentoEnum.MENSAL
            Case TRIMESTRAL
                Return AgrupamentoEnum.TRIMESTRAL
            Case SEMESTRAL
                Return AgrupamentoEnum.SEMESTRAL
            Case ANUAL
                Return AgrupamentoEnum.ANUAL
            ' An unrecognised label, including Nothing or empty, falls back to DIARIO instead of
            ' failing.
            Case Else
                Return AgrupamentoEnum.DIARIO
        End Select
    End Function
    Public Shared Function GetEnumDes(ByVal ATipo As AgrupamentoEnum) As String
        ' Starts empty, so an enum value outside the seven cases returns an empty string.
        Dim des As String = ""
        Select Case ATipo
            Case AgrupamentoEnum.DIARIO
                des = DIARIO
            Case AgrupamentoEnum.SEMANAL
                des = SEMANAL
            Case AgrupamentoEnum.QUINZENAL
                des = QUINZENAL
            Case AgrupamentoEnum.MENSAL
                des = MENSAL
            Case AgrupamentoEnum.TRIMESTRAL
                des = TRIMESTRAL
            Case AgrupamentoEnum.SEMESTRAL
                des = SEMESTRAL
            Case AgrupamentoEnum.ANUAL
                des = ANUAL
        End Select
        Return des
    End Function
End Class
End Namespace
