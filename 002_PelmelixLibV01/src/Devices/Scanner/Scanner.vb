Option Strict On
Imports WIA

Namespace Devices.Scanner
    ''' <summary>
    ''' Acquires images through WIA dialogs and saves them to a file in the chosen format.
    ''' </summary>
    Public Class Scanner
        Private FPathImg As String
        Private FImagem As Image
        Private FStrCodExtesion As String 'Variável que responde a escolha do CLSID de categoria do Formato de Imagem
        Private FNomExt As String 'O nome da Extensão do arquivo de Imagem. EX: "bmp."

        ''' <summary>
        ''' The default target is imagem.&lt;ext&gt; in the temp folder, and SetExtension runs first
        ''' so FNomExt is set. A later SetExtension changes the transfer format but not this path.
        ''' </summary>
        Public Sub New(Optional ByVal AStrExtension As TipoImagem = TipoImagem.BMP)
            FPathImg = My.Computer.FileSystem.SpecialDirectories.Temp
            Me.SetExtension(AStrExtension)
            FPathImg = IO.Path.Combine(FPathImg, "imagem." & FNomExt)
        End Sub

        ''' <summary>
        ''' Returns False for BMP as well as for unknown values; both leave the BMP format set.
        ''' </summary>
        Public Function SetExtension(ByVal AExtensionImg As TipoImagem) As Boolean
            'Resposta para setar a extensão do arquivo 
            Select Case AExtensionImg
                Case TipoImagem.GIF
                    FNomExt = "gif"
                    FStrCodExtesion = "{B96B3CB0-0728-11D3-9D7B-0000F81EF32E}" ' Gif
                    Return True

                Case TipoImagem.JPEG
                    FNomExt = "jpeg"
                    FStrCodExtesion = "{B96B3CAE-0728-11D3-9D7B-0000F81EF32E}" ' Jpeg
                    Return True

                Case TipoImagem.PNG
                    FNomExt = "png"
                    FStrCodExtesion = "{B96B3CAF-0728-11D3-9D7B-0000F81EF32E}" ' Png
                    Return True

                Case TipoImagem.TIFF
                    FNomExt = "tiff"
                    FStrCodExtesion = "{B96B3CB1-0728-11D3-9D7B-0000F81EF32E}" ' Tiff
                    Return True

                Case Else
                    FNomExt = "bmp"
                    FStrCodExtesion = "{B96B3CAB-0728-11D3-9D7B-0000F81EF32E}" ' Bmp
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Takes the whole path, name and extension included. The extension is not checked against
        ''' the transfer format.
        ''' </summary>
        Public Sub SetPath(ByVal AStrAllPath As String)
            FPathImg = AStrAllPath
        End Sub

        Public ReadOnly Property ImagemScan() As Image
            Get
                Return FImagem
            End Get
        End Property

        'Gerencia diálogos na tela
        Public Function ScanImage() As Image
            'Declarações necessárias para scanner operar:
            Dim WiaDevMug As DeviceManager = Nothing
            Dim WiaCommDig As CommonDialog = Nothing
            Dim WiaImgFile As ImageFile = Nothing
            Dim WiaItem As Items = Nothing
            Dim WiaDev As Device = Nothing

            ' With CancelError True, cancelling the device dialog raises an error. It then ends
            ' here, like a missing scanner, with a message and Nothing.
            Try
                ' Cria duas novas instâncias (objetos)
                WiaDevMug = New DeviceManagerClass
                WiaCommDig = New CommonDialogClass
                ' Apresenta a caixa de diálogo para o usuário escolher o dispositivo
                WiaDev = WiaCommDig.ShowSelectDevice(WiaDeviceType.ScannerDeviceType, False, True)
            Catch ex As Exception
                MsgBox("Há um problema ao conectar-se ao Scanner" & Chr(13) & Chr(10) & "Verifique se ele está conectado ou funcionando", MsgBoxStyle.Information, "Scanner não responde")
                Return Nothing
            End Try

            ' The chosen device is matched by ID against the manager's list to get a DeviceInfo
            ' that can connect.
            For Each Wia As DeviceInfo In WiaDevMug.DeviceInfos
                ' ShowSelectItems is called with CancelError False, so a cancel returns Nothing
                ' instead of raising, which is why WiaItem is checked. Item(1) is the first item,
                ' since WIA collections start at 1. SaveFile does not overwrite, so an existing
                ' file at the path is deleted first.
                Try

                    'Se o Wia ID do dispositivo for o mesmo que o ID selecionado pelo usuário, carregar os dados no seletor de eventos
                    If (Wia.DeviceID = WiaDev.DeviceID) Then

                        ' Conecta ao dispositivo
                        WiaDev = Wia.Connect()
                        ' Entregar para o usuário as tarefas que o scanner poderá fazer
                        WiaItem = WiaCommDig.ShowSelectItems(WiaDev, WiaImageIntent.UnspecifiedIntent, WiaImageBias.MaximizeQuality, True, True, False)

                        ' Se o usuário não qiser realizar ação alguma, a mesma aqui será fechada (Muito útil no tracking de erros)
                        If Not IsNothing(WiaItem) Then

                            ' Fazer a varredura (Scanear)
                            WiaImgFile = DirectCast(WiaCommDig.ShowTransfer(WiaItem.Item(1), FStrCodExtesion, True), ImageFile) ' Nesse ponto,  o TYPE da categoria do Formato de Imagem é escolhido 

                            ' Verifica se já há algum arquivo com o caminho designado, o mesmo será apagado.
                            If My.Computer.FileSystem.FileExists(FPathImg) = True Then My.Computer.FileSystem.DeleteFile(FPathImg)

                            ' Salva o arquivo em disco
                            WiaImgFile.SaveFile(FPathImg)
                            ' Read through memory: FromFile would keep the file open for the life of
                            ' the image, so a new scan or Clear could not delete it.
                            FImagem = Bitmap.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(FPathImg)))
                            Return FImagem
                        End If
                    End If

                Catch ex As Exception
                    Throw ex
                End Try

            Next Wia
            ' Reached when the user cancels the item dialog or no listed device matches.
            Return Nothing
        End Function

        'Gerencia diálogos na tela
        Public Function ScanImageOnDisk() As String
            'Declarações necessárias para scanner operar:
            Dim WiaDevMug As DeviceManager = Nothing
            Dim WiaCommDig As CommonDialog = Nothing
            Dim WiaImgFile As ImageFile = Nothing
            Dim WiaItem As Items = Nothing
            Dim WiaDev As Device = Nothing
            Dim LFilename As String = ""
            Dim LSave As New SaveFileDialog

            'Filtro de Arquivos
            LSave.FileName = "Imagem." & FNomExt
            ' The default name carries the transfer format's extension.
            LSave.Filter = "Image Files (*.bmp, *.gif, *.jpg, *png)|*.bmp;*.gif;*.jpg;*.png"

            ' Same device selection as ScanImage; a cancel or failure shows the message and
            ' returns Nothing.
            Try
                ' Cria duas novas instâncias (objetos)
                WiaDevMug = New DeviceManagerClass
                WiaCommDig = New CommonDialogClass
                ' Apresenta a caixa de diálogo para o usuário escolher o dispositivo
                WiaDev = WiaCommDig.ShowSelectDevice(WiaDeviceType.ScannerDeviceType, False, True)
            Catch ex As Exception
                MsgBox("Há um problema ao conectar-se ao Scanner" & Chr(13) & Chr(10) & "Verifique se ele está conectado ou funcionando", MsgBoxStyle.Information, "Scanner não responde")
                Return Nothing
            End Try
            For Each Wia As DeviceInfo In WiaDevMug.DeviceInfos
                Try
                    LFilename = LSave.FileName
                    'Se o Wia ID do dispositivo for o mesmo que o ID selecionado pelo usuário, carregar os dados no seletor de eventos
                    If (Wia.DeviceID = WiaDev.DeviceID) Then
                        ' Conecta ao dispositivo
                        WiaDev = Wia.Connect()

                        ' Entregar para o usuário as tarefas que o scanner poderá fazer
                        WiaItem = WiaCommDig.ShowSelectItems(WiaDev, WiaImageIntent.UnspecifiedIntent, WiaImageBias.MaximizeQuality, True, True, False)
                        ' Se o usuário não qiser realizar ação alguma, a mesma aqui será fechada (Muito útil no tracking de erros)
                        If Not IsNothing(WiaItem) Then

                            ' Fazer a varredura (Scanear)
                            WiaImgFile = DirectCast(WiaCommDig.ShowTransfer(WiaItem.Item(1), FStrCodExtesion, True), ImageFile) ' Nesse ponto,  o TYPE da categoria do Formato de Imagem é escolhido 
                            ' The scan is already transferred at this point. Cancelling here
                            ' discards it and the method returns Nothing, leaving FImagem
                            ' unchanged.
                            If LSave.ShowDialog() = DialogResult.OK Then
                                ' SaveFile does not overwrite, so any file already at the chosen
                                ' path is deleted first.
                                LFilename = LSave.FileName
                                ' Verifica se já há algum arquivo com o caminho designado, o mesmo será apagado.
                                If My.Computer.FileSystem.FileExists(LFilename) = True Then My.Computer.FileSystem.DeleteFile(LFilename)

                                ' Salva o arquivo em disco para o usuário
                                WiaImgFile.SaveFile(LFilename)
                                Return LFilename
                            End If

                        End If
                    End If

                Catch ex As Exception
                    Throw ex
                End Try

            Next Wia
            Return Nothing
        End Function

        ''' <summary>
        ''' Needs an image from ScanImage, since FImagem is Nothing before that. Save without a
        ''' format writes the image's own format, so the extension typed does not convert it.
        ''' </summary>
        Public Sub SaveImagem()
            Dim LSave As New SaveFileDialog
            'Filtro de Arquivos
            LSave.FileName = "Imagem.png"
            LSave.Filter = "Image Files (*.bmp, *.gif, *.jpg, *png)|*.bmp;*.gif;*.jpg;*.png"
            If LSave.ShowDialog() = DialogResult.OK Then
                Dim LFilename As String = LSave.FileName
                FImagem.Save(LFilename)
            End If
        End Sub

        Public Sub Clear()
            FImagem = Nothing
            If My.Computer.FileSystem.FileExists(FPathImg) Then My.Computer.FileSystem.DeleteFile(FPathImg)
            FPathImg = Nothing
        End Sub

    End Class
End Namespace
