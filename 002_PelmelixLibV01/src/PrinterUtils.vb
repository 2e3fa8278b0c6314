Imports System.Drawing.Printing
Public Class PrinterUtils
    ''' <summary>
    ''' Appends to the existing items without clearing them, so repeated calls duplicate names.
    ''' Errors are shown in a message box, not thrown.
    ''' </summary>
    Public Shared Sub CarregarImpressoras(ByRef AComboBox As ComboBox)
        Dim count As Integer = 0

        Try
            'retorna o número de impressoras instaladas no computador
            count = PrinterSettings.InstalledPrinters.Count

            With PrinterSettings.InstalledPrinters
                '-1 porque o loop conta a da posição 0
                For i As Integer = 0 To count - 1

                    'adiciona o nome da impressora ao ComboBox
                    AComboBox.Items.Add(.Item(i))
                Next
            End With

            'seleciona o primeiro item por padrão
            If AComboBox.Items.Count > 0 Then
                AComboBox.SelectedIndex = 0
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
