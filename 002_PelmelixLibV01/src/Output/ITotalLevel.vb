Namespace Output

    ''' <summary>
    ''' Each accumulation arrives as one TotalLevelAccumulateArgs rather than as separate
    ''' parameters.
    ''' </summary>
    Public Interface ITotalLevel

        Sub Initialize()

        Sub Accumulate(Args As TotalLevelAccumulateArgs)

    End Interface

End Namespace
