''' <summary>
''' Holds one MouseCalculator that the whole program shares, created together with the module.
''' </summary>
Public Module ThisSystem

    Public Property Mouse As MouseCalculator = New MouseCalculator
End Module
