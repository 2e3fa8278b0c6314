' Document kind, where Nulo (zero, the enum default) marks neither CPF nor CNPJ.
Namespace Controls

    Public Enum Document
        Nulo = 0
        CPF = 1
        CNPJ = 2
    End Enum

End Namespace
