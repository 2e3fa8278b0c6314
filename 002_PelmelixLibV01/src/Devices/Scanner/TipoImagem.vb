Namespace Devices.Scanner
    ''' <summary>
    ''' Define os tipos de imagens que podem ser salvas.
    ''' </summary>
    Public Enum TipoImagem
        ''' <summary>
        ''' BMP is 0, so an unset TipoImagem means BMP.
        ''' </summary>
        BMP
        JPEG
        PNG
        GIF
        TIFF
    End Enum
End Namespace
