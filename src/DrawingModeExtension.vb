Public Module DrawingModeExtension

    ''' <summary>
    ''' Every drawing tool locates a new shape on the canvas; only Select does not.
    ''' </summary>
    Public Function IsLocatingMode(mode As DrawingMode) As Boolean
        Return mode <> DrawingMode.Select
    End Function
End Module
