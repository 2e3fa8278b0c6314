' Date-time interval units from year (1) down to second (6), with no zero member.
Namespace DB
    Public Enum DBIntervaloData
        Ano = 1
        Mes = 2
        Dia = 3
        Hora = 4
        Minuto = 5
        Segundo = 6
    End Enum
End Namespace
