Imports PridaLio

''' <summary>
''' Drives a Comms object against the controller process that StandInController puts behind a
''' pseudo-terminal. Handlers wired in the constructor count map reads, live frames and failures,
''' and record each status change. WaitFor pumps messages until those counts reach the expected
''' values. Each test therefore has to connect, then wait on the counters before it reads
''' ControllersMap or Buffer.RealTime, and disconnect before the controller is disposed.
''' </summary>
Public Class CommsTests
    Implements IDisposable

    Private ReadOnly form As New frmMain
    Private ReadOnly comms As New Comms
    Private maps As Integer
    Private frames As Integer
    Private failures As Integer
    ''' <summary>
    ''' Every status is kept as it changes, so a brief Connected can still be found after Comms has
    ''' moved on to LiveMode.
    ''' </summary>
    Private statuses As New List(Of Comms.ConnectionStatusCode)

    Public Sub New()
        AddHandler comms.ControllersMapRead, Sub() maps += 1
        AddHandler comms.LiveModeDataReceived, Sub() frames += 1
        AddHandler comms.DeviceConnectionFailed, Sub() failures += 1
        AddHandler comms.ConnectionStatusChanged, Sub() statuses.Add(comms.ConnectionStatus)
    End Sub

    ' As frmMain.TSConnect_Click connects, then waits for the map read and a live frame.
    Private Sub Connect(port As String)
        ' Connect only opens the port. The map read and the first frame come back later through
        ' events, which is why the wait follows it.
        Assert.True(comms.Connect(form, port, Text.Encoding.GetEncoding(1252)))
        Assert.True(StandInController.WaitFor(Function() maps = 1 AndAlso frames = 1))
    End Sub

    <Fact>
    Public Sub ConnectReadsTheMapThenLiveFrames()
        Using controller As New StandInController("/dev/ttyS91")
            Connect(controller.Port)

            Assert.Contains(Comms.ConnectionStatusCode.Connected, statuses)
            Assert.Equal(Comms.ConnectionStatusCode.LiveMode, comms.ConnectionStatus)
            ' The stand-in's map: load bins 10 + 6i, speed bins 500 + 500i, cell 10 + 2 col + row.
            Assert.Equal(16, comms.ControllersMap.LoadArray(1))
            ' Speed bin 15 is 500 + 500 × 15 = 8000.
            Assert.Equal(8000, comms.ControllersMap.SpeedArray(15))
            ' Cell 17 is row 1, column 1, so 10 + 2 × 1 + 1 = 13.
            Assert.Equal(13, comms.ControllersMap.AdvArray(17))
            ' The controller always sets byte 47 of a frame to &H3F. RealTime holds one character
            ' per byte, so Asc gets the byte back.
            Assert.Equal(&H3F, Asc(Buffer.RealTime(47)))

            ' Three seconds and more with nothing to send is no time-out.
            Dim quietUntil = DateTime.Now.AddSeconds(3.5)
            ' Dialogs.Closed closes any modal dialog that opens during the 3.5-second wait. An
            ' empty list means no time-out message appeared.
            Assert.Empty(Dialogs.Closed(Sub() StandInController.WaitFor(Function() DateTime.Now > quietUntil)))
            Assert.Equal(Comms.ConnectionStatusCode.LiveMode, comms.ConnectionStatus)
            comms.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub RefusedHandshakeFailsAndDisconnects()
        Using controller As New StandInController("/dev/ttyS92", "--refuse")
            ' Connect still returns True here, because the refusal arrives later and is reported
            ' through DeviceConnectionFailed.
            Assert.True(comms.Connect(form, controller.Port, Text.Encoding.GetEncoding(1252)))

            Assert.True(StandInController.WaitFor(Function() failures = 1))
            Assert.Equal(Comms.ConnectionStatusCode.Disconnected, comms.ConnectionStatus)
            Assert.False(comms.IsConnected)
        End Using
    End Sub

    <Fact>
    Public Sub NoiseBeforeAReplyIsPassedOver()
        Using port As New StandInController("/dev/ttyS93", peer:="STDIO")
            Assert.True(comms.Connect(form, port.Port, Text.Encoding.GetEncoding(1252)))

            ' Five bytes with no preamble, then one stray byte before the product check's reply.
            port.Send(1, 2, 3, 4, 5, 0, &H4D, &H45, 1, 0, &HF, 0)

            ' The bytes sent are 4D 45, a size of 1, command &HF (the product check &HE plus one)
            ' and status 0. Connected is reached only if Comms skipped the six bytes before that
            ' preamble.
            Assert.True(StandInController.WaitFor(Function() statuses.Contains(Comms.ConnectionStatusCode.Connected)))
            comms.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub CommandsSentWhileAwaitingAReplyGoOutAfterItInOrder()
        Using controller As New StandInController("/dev/ttyS91")
            Connect(controller.Port)

            comms.writeMapCell(5, 40)
            ' PROTO_FAIL comes back because the earlier write is still awaiting its reply. The
            ' request still goes out afterwards, as the advance of 41 and the log order show.
            Assert.Equal(Comms.Proto_Response.PROTO_FAIL, comms.SendCommand(Comms.Proto_Commands.SET_MAP_PART_DATA_REQ, New Byte() {5, 41}, 2, False))
            comms.getFullMap()

            Assert.True(StandInController.WaitFor(Function() maps = 2))
            Assert.Equal(41, comms.ControllersMap.AdvArray(5))
            Dim log = controller.Log
            ' The controller writes "request XX [payload]" to standard error, and
            ' StandInController collects it into Log.
            Assert.True(log.IndexOf("request 00 [5 40]") < log.IndexOf("request 00 [5 41]"))
            comms.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub WritesComeBackInTheNextMapReadAndLiveFrame()
        Using controller As New StandInController("/dev/ttyS91")
            Connect(controller.Port)

            comms.writeLoadCell(3, 99)
            comms.rpmLimits.hard = 6100
            comms.setAndBurnRPMLimits()
            comms.getFullMap()
            comms.getRTFrame(True)

            Assert.True(StandInController.WaitFor(Function() maps = 2 AndAlso frames = 2))
            Assert.Equal(99, comms.ControllersMap.LoadArray(3))
            ' Frame bytes 29 and 30 hold the hard cut low byte first: 6100 = &H17D4, and 212 + 256
            ' × 23 = 6100.
            Assert.Equal(6100, Asc(Buffer.RealTime(29)) + 256 * Asc(Buffer.RealTime(30)))
            comms.Disconnect()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A new frmMain is made for each test and disposed with it.
        form.Dispose()
    End Sub

End Class
