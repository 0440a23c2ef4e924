Imports System.IO.Ports

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Checks that the default frmMain starts with its title and port list, that 320 map bytes are
''' parsed into the three map arrays, and one checksum. The assembly-level setting runs tests one at
''' a time, which the shared port name /dev/ttyS91 in several test classes needs.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormComesUpWithEditionTitleAndPortList()
        ' The start runs the form's default instance.
        Dim form = Global.PridaLio.My.MyProject.Forms.frmMain
        form.Show()
        Try
            Assert.EndsWith("Professional Edition", form.Text)
            ' The order must match GetPortNames exactly.
            Assert.Equal(SerialPort.GetPortNames(), form.cmbPort.Items.Cast(Of String)().ToArray())
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MapBytesLandInLoadSpeedAndAdvanceArrays()
        ' 320 bytes hold 16 load words, 16 speed words and 256 one-byte advances: 32 + 32 + 256.
        Dim data(319) As Byte
        For i = 0 To 15
            ' Words are little-endian: load 300 + i at offset 2i, and speed 1000 + 500i at offset
            ' 32 + 2i.
            BitConverter.GetBytes(CUShort(300 + i)).CopyTo(data, i * 2)
            BitConverter.GetBytes(CUShort(1000 + i * 500)).CopyTo(data, 32 + i * 2)
        Next
        For i = 0 To 255
            data(64 + i) = CByte(i)
        Next
        Dim comms As New PridaLio.Comms
        Dim raised = False
        AddHandler comms.ControllersMapRead, Sub() raised = True

        comms.mapReceived(data, 320)

        Assert.True(raised)
        Assert.Equal(300, comms.ControllersMap.LoadArray(0))
        Assert.Equal(315, comms.ControllersMap.LoadArray(15))
        Assert.Equal(1000, comms.ControllersMap.SpeedArray(0))
        ' 1000 + 500 × 15 = 8500.
        Assert.Equal(8500, comms.ControllersMap.SpeedArray(15))
        Assert.Equal(Enumerable.Range(0, 256).ToArray(), comms.ControllersMap.AdvArray)
    End Sub

    <Fact>
    Public Sub ChecksumOfCommentExample()
        ' The running sums go low 2, high 2, then low 7, high 9, giving (9 << 8) Or 7 = &H907.
        Assert.Equal(CUShort(&H907), PridaLio.Comms.ComputeCrc(New Byte() {2, 5}, 2))
    End Sub

End Class
