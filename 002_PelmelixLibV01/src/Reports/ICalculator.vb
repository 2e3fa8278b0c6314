' Derives one computed value of any type from a DataRow.
Namespace Reports
    Public Interface ICalculator
        Function Calculate(ARow As DataRow) As Object
    End Interface

End Namespace
