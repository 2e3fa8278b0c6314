''' <summary>
''' Tipos de dados
''' </summary>
Public Enum TipoDados
    Texto
    Numero
    [Data]
    Lista
    Hora
    Memorando
End Enum

''' <summary>
''' Tipos de arquivos de documento
''' </summary>
Public Enum TipoArquivoDocumento
    Word
    Rtf
    HTML
    Docx
End Enum

Public Enum EstadoPopup
    Escondida
    Aparecendo
    Visivel
    Desaparecendo
End Enum

''' <summary>
''' Values are set explicitly, 0 to 9, so reordering members keeps their numbers; renumbering
''' would change stored values.
''' </summary>
Public Enum TipFormato
    Texto = 0
    Moeda = 1
    Data = 2
    NumericoSemCasas = 3
    Numerico1Casa = 4
    Numerico2Casas = 5
    Numerico3Casas = 6
    NumeroExtenso = 7
    Lista = 8
    Hora = 9
End Enum
