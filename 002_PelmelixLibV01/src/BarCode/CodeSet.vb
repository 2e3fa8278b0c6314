Namespace BarCode
    ''' <summary>
    ''' Implicit values are 0, 1 and 2 in the order CodeA, CodeB, CodeC.
    ''' </summary>
    Public Enum CodeSet

        ' Set A contains all ASCII and control characters.
        CodeA

        ' Set B contains all ASCII characters.
        CodeB

        ' Set C contains only numeric characters. (Recommended for barcode
        ' data entry.)
        CodeC

    End Enum
End Namespace
