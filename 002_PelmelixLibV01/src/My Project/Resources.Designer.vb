Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Recursos do projeto (My Project\Resources.resx): a mensagem de conversão e as imagens dos controles.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pelmelix.Lib.V01.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ERRO_CONVERSAO() As String
            Get
                Return ResourceManager.GetString("ERRO_CONVERSAO", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property btnAdd() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnAdd", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnPesquisarLupa() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnPesquisarLupa", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnPesquisarLupa_peq() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnPesquisarLupa_peq", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ajax() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ajax", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnPrintSettings() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnPrintSettings", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnNew() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnNew", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnOpen() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnOpen", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnSave() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnSave", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnCopy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnCopy", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnPaste() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnPaste", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnBold() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnBold", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnItalic() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnItalic", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnUnderline() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnUnderline", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnLeft() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnLeft", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnCenter() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnCenter", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnRight() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnRight", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnMarcadores() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnMarcadores", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tag_green() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tag_green", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnImprimir() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnImprimir", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
