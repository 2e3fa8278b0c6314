' Total level contract: initialize, accumulate per args, print totals and reset them.
Namespace Output

    Public Interface ITotalLevel

        Sub Initialize()

        Sub Accumulate(ByVal AArgs As TotalLevelAccumulateArgs)

        Sub PrintTotais()

        Sub ZeraTotais()

    End Interface

End Namespace
