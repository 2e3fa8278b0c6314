' Phone format styles: digits only, with DDD area code, or international.
Namespace Formatter
    Public Enum TipoFone
        SomenteNumero
        IncluiDDD
        Internacional
    End Enum
End Namespace
