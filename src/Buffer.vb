''' <summary>
''' The last live frame as Comms received it, one character per byte.
''' </summary>
Public Module Buffer
    Public RealTime As String
End Module
