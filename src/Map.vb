''' <summary>
''' Holds one ignition map: 16 load and 16 speed bins, 256 row-major advance cells and temperature
''' correction tables. StoreMap fills the bins and advance cells from a raw byte block.
''' </summary>
Public Class Map

    Public AdvArray(0 To 255) As Integer
    Public LoadArray(0 To 16) As Integer
    Public SpeedArray(0 To 16) As Integer
    Public Name As String
    Public CLTTemps(0 To 8) As Integer
    Public CLTMods(0 To 8) As Integer
    Public IATTemps(0 To 8) As Integer
    Public IATMods(0 To 8) As Integer
    Public CheckSum As String
    Public Load_Mode As Integer

    ''' <summary>
    ''' Load bins come from bytes 0 to 31 and speed bins from bytes 32 to 63, as unsigned 16-bit
    ''' values in machine byte order.
    ''' </summary>
    Public Sub StoreMap(ByVal MapData() As Byte)
        'Data at +64


        For I As Integer = 0 To 16 - 1
            LoadArray(I) = BitConverter.ToUInt16(MapData, (I * 2))
        Next
        For I As Integer = 0 To 16 - 1
            SpeedArray(I) = BitConverter.ToUInt16(MapData, 32 + (I * 2))
        Next
        For I As Integer = 0 To 256 - 1
            AdvArray(I) = MapData(64 + I)
        Next


    End Sub

End Class
