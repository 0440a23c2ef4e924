Imports System.Text
Imports System.IO.Ports
Imports System.Threading

Public Class Comms
    Implements IDisposable

    'The serial port used for communications (disposed by the main form)
    Public WithEvents s_port As IO.Ports.SerialPort
    Private myForm As Form
    Event DeviceConnectionFailed()
    'Something has changed in connection
    Event ConnectionStatusChanged()
    'Live mode frame received
    Event LiveModeDataReceived()
    ''' <summary>
    ''' Requests use even codes, and each response is the request code plus one.
    ''' </summary>
    Enum Proto_Response
        PROTO_OK = 0
        PROTO_FAIL = 1
    End Enum
    Enum ConnectionStatusCode
        Disconnected = 0
        Connecting = 1
        Connected = 2
        ConfigMode = 3
        LiveMode = 4
    End Enum
    Public Enum Proto_Commands
        SET_MAP_PART_DATA_REQ = &H0
        SET_MAP_PART_DATA_RSP = &H1
        SET_MAP_FULL_DATA_REQ = &H2
        SET_MAP_FULL_DATA_RSP = &H3

        SET_BURN_LOAD_DATA_REQ = &H4
        SET_BURN_LOAD_DATA_RSP = &H5

        SET_BURN_RPM_DATA_REQ = &H6
        SET_BURN_RPM_DATA_RSP = &H7

        GET_FULL_MAP_REQ = &H8
        GET_FULL_MAP_RSP = &H9

        STORE_MAP_REQ = &HA
        STORE_MAP_RSP = &HB

        SET_BURN_RPM_VALUES_REQ = &HC
        SET_BURN_RPM_VALUES_RSP = &HD

        CHECK_PRODUCT_REQ = &HE
        CHECK_PRODUCT_RSP = &HF

        SET_BURN_LOAD_AND_TRIGGER_MODES_REQ = &H10
        SET_BURN_LOAD_AND_TRIGGER_MODES_RSP = &H11

        SET_BURN_AUX_INFO_REQ = &H12
        SET_BURN_AUX_INFO_RSP = &H13

        CALIBRATE_TPS_REQ = &H14
        CALIBRATE_TPS_RSP = &H15

        RT_REQ = &H32
    End Enum
    ''' <summary>
    ''' Payload lengths of replies, not counting the 5-byte header.
    ''' </summary>
    Public Enum Command_Size
        RSP_SET_MAP_PART_DATA_SIZE = 1
        RSP_SET_MAP_FULL_DATA_SIZE = 1
        RSP_SET_BURN_LOAD_DATA_SIZE = 1
        RSP_SET_BURN_RPM_DATA_SIZE = 1
        RSP_GET_FULL_MAP_SIZE = 321
        RSP_STORE_MAP_RSP = 1
        RSP_SET_BURN_RPM_VALUES_SIZE = 1
        RSP_CHECK_PRODUCT_SIZE = 1
        RSP_SET_BURN_LOAD_AND_TRIGGER_MODE_SIZE = 1
        RSP_SET_BURN_AUX_INFO_SIZE = 1
        RSP_CALIBRATE_TPS_SIZE = 1
        RSP_RT_SIZE = 65
    End Enum
    Private Structure QueuedTask_T
        Dim command As Proto_Commands
        Dim data() As Byte
        Dim size As UShort
    End Structure

    Private Shared mainClass As frmMain
    ''' <summary>
    ''' These fields are Shared, so the lock, the queue, the receive buffer and the state are
    ''' common to all Comms instances.
    ''' </summary>
    Private Shared connCode As ConnectionStatusCode = ConnectionStatusCode.Disconnected

    Property ConnectionStatus() As ConnectionStatusCode
        Get
            Return connCode
        End Get
        Private Set(ByVal value As ConnectionStatusCode)
            ' The event fires only on an actual change, so setting the same state again is
            ' silent.
            If connCode <> value Then
                connCode = value
                'Connection status selectively rised events invoked
                RaiseEvent ConnectionStatusChanged()
            End If
        End Set
    End Property

    ReadOnly Property IsConnected() As Boolean
        Get
            ' Depends on enum order: Connected, ConfigMode and LiveMode must stay the values
            ' at or above Connected.
            Return (connCode >= ConnectionStatusCode.Connected)
        End Get
    End Property

    Public Event ControllersMapRead()
    Public ControllersMap As New Map

    Private comm_timer As New Threading.Timer(AddressOf commsTimeout)
    Private Shared commsLocked As Boolean = False
    Private Shared task_Q As New Queue(Of QueuedTask_T)
    Private Shared rx_buf As New Generic.List(Of Byte)


    Public Function Connect(ByRef mainClassParam As frmMain, ByVal portName As String, ByVal encoding As Text.Encoding) As Boolean
        'I need a reference so that I can control the UI from here (After settin this the connection open
        'really fast so I can not open it now leave here for if a connection close event goes thru here...)
        mainClass = mainClassParam
        ' Any failure while opening returns False instead of throwing.
        Try
            If s_port IsNot Nothing Then
                If s_port.IsOpen Then
                    s_port.Close()
                End If
                s_port.Dispose()
            End If

            'Initially the ConnectionStatusCode is disconnected
            ConnectionStatus = ConnectionStatusCode.Disconnected

            'Create the new port and open it
            s_port = New SerialPort(portName, 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)

            s_port.Encoding = encoding
            s_port.Open()

            'Mono never raises DataReceived, so there a thread hands waiting bytes to the handler
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                Dim port As SerialPort = s_port
                Dim poll As New Thread(Sub()
                                           Try
                                               While port.IsOpen
                                                   If port.BytesToRead > 0 Then s_port_DataReceived(port, Nothing) Else Thread.Sleep(10)
                                               End While
                                           Catch ex As InvalidOperationException
                                               'nop: the port was closed
                                           End Try
                                       End Sub)
                poll.IsBackground = True
                poll.Start()
            End If

            'Did it work? then change connection status
            If s_port.IsOpen = True Then
                'Update status
                ConnectionStatus = ConnectionStatusCode.Connecting
                'Fire check product and handshake tear off
                Dim dummyArr(0) As Byte
                ' The handshake continues in s_port_DataReceived when the 0x0F reply arrives.
                SendCommand(Proto_Commands.CHECK_PRODUCT_REQ, dummyArr, 0, False)
            End If

            Return s_port.IsOpen()
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Disconnect()
        'Port must be opened in order to close it
        If s_port.IsOpen = True Then
            s_port.DiscardInBuffer()
            s_port.DiscardOutBuffer()
            s_port.Close()
        End If
        ' Releases the lock so the next command can be sent after reconnecting, and drops the
        ' commands still queued for this link.
        commsLocked = False
        SyncLock task_Q
            task_Q.Clear()
        End SyncLock
        comm_timer.Change(Timeout.Infinite, 0)
        'Update status
        ConnectionStatus = ConnectionStatusCode.Disconnected
    End Sub

    Public Shared Function ComputeCrc(ByVal data() As Byte, ByVal size As Integer) As UInt16
        Dim crc_low As Integer = 0
        Dim crc_hi As Integer = 0
        Dim idx As Integer = 0

        'Compute CRC
        For idx = 0 To size - 1
            ' Two running sums mod 255, with the low sum sent first. Example: bytes 02 05 give
            ' low 2 then 7 and high 2 then 9, so 0x0907. Both sums stay below 255, so the
            ' shift never overflows 16 bits.
            crc_low = (data(idx) + crc_low) Mod 255
            crc_hi = (crc_hi + crc_low) Mod 255
        Next

        'Combine CRC
        Return CUShort((crc_hi << 8) Or crc_low)
    End Function

    ''' <summary>
    ''' Runs on a timer thread. Disconnect waits until the message box is dismissed.
    ''' </summary>
    Private Sub commsTimeout(ByVal stateInfo As Object)
        'Inform
        MsgBox("Communication timed out. Please retry")
        'Drop and clear
        Me.Disconnect()
        'Update UI
        mainClass.UseWaitCursor = False
        'Disable it forever
        comm_timer.Change(Timeout.Infinite, 0)
        Return
    End Sub

    Public Function SendCommand(ByVal commandCode As Proto_Commands, ByRef data() As Byte, ByVal size As Integer, ByVal forceQ As Boolean) As Proto_Response
        Dim crc As UInt16
        Dim tx_buf(1024) As Byte
        Dim strbuf As String
        If s_port.IsOpen = False Then
            Return Proto_Response.PROTO_FAIL
        End If
        ' While a command is awaiting its reply, anything except an unforced RT_REQ is copied
        ' and queued, yet PROTO_FAIL is still returned below, so PROTO_FAIL from a locked call
        ' does not mean the command was lost. An unforced RT_REQ is simply dropped. The UI and
        ' the serial thread both send, so the check, the queue and the lock are taken together.
        SyncLock task_Q
            If commsLocked = True Then
                'If live mode and not forced then throw away buffers
                If commandCode <> Proto_Commands.RT_REQ Or forceQ = True Then
                    Debug.WriteLine("Queueing " & commandCode)
                    'If locked queue a buffer
                    Dim taskToQueue As QueuedTask_T

                    taskToQueue.command = commandCode
                    ' The clone lets the caller reuse its array before the queued send happens.
                    taskToQueue.data = data.Clone
                    taskToQueue.size = size
                    task_Q.Enqueue(taskToQueue)
                End If
            End If

            'If there s a command already running DON T EXECUTE
            If commsLocked = True Then
                Debug.WriteLine("Comms locked")
                Return Proto_Response.PROTO_FAIL
            Else
                commsLocked = True
            End If
        End SyncLock
        'Activate timer to act on time exceeding
        comm_timer.Change(3000, Timeout.Infinite)
        Debug.WriteLine("Sending command " & commandCode.ToString)
        'Two command types: In Live Mode just the code byte is sent
        If commandCode = Proto_Commands.RT_REQ Then
            tx_buf(0) = commandCode
            'Update status
            ConnectionStatus = ConnectionStatusCode.LiveMode
            'We are about to perform a live read

            'Write to ECU
            Try
                s_port.Write(tx_buf, 0, 1)
            Catch ex As Exception
                Array.Clear(tx_buf, 0, 1024)
                Return Proto_Response.PROTO_FAIL
            End Try

        Else
            'For any other command size
            tx_buf(0) = &H4D
            tx_buf(1) = &H45

            ' Only the low two bytes of size are sent, low byte first on a little-endian
            ' machine. The command code likewise keeps only its lowest byte.
            Array.Copy(BitConverter.GetBytes(size), 0, tx_buf, 2, 2)
            Array.Copy(BitConverter.GetBytes(CInt(commandCode)), 0, tx_buf, 4, 1)

            'Data for the commands that need data
            Array.Copy(data, 0, tx_buf, 5, size)

            'Crc computation for command and data
            Dim crcarr(0 To (1 + size)) As Byte

            ' The checksum covers the command byte and the payload, size + 1 bytes, not the
            ' preamble or length. Example: CHECK_PRODUCT_REQ with size 0 sums the single byte
            ' 0x0E.
            Array.Copy(tx_buf, 4, crcarr, 0, size + 1)
            crc = ComputeCrc(crcarr, 1 + size)

            'Place CRC
            Array.Copy(BitConverter.GetBytes(crc), 0, tx_buf, 5 + size, 2)

            'Debug msg
            strbuf = String.Join(" ", tx_buf)
            Debug.WriteLine("Write: " & strbuf.Length & " " & strbuf)

            'Write to ECU
            Try
                ' Frame length is 2 preamble + 2 size + 1 command + size payload + 2 CRC =
                ' size + 7, so 7 bytes for an empty command. size must stay at or below 1018
                ' to fit tx_buf.
                s_port.Write(tx_buf, 0, size + 7)
            Catch ex As Exception
                Array.Clear(tx_buf, 0, 1024)
                Return Proto_Response.PROTO_FAIL
            End Try

            'Update status
            Select Case commandCode
                Case Proto_Commands.CHECK_PRODUCT_REQ
                    'Handshake still pending, so no change
                    ConnectionStatus = ConnectionStatusCode.Connecting
                Case Proto_Commands.RT_REQ
                    'Connected -> Live Mode
                    ConnectionStatus = ConnectionStatusCode.LiveMode
                Case Else
                    'Connected ->Config Mode
                    ConnectionStatus = ConnectionStatusCode.ConfigMode
            End Select

            'Clear everything
            Array.Clear(tx_buf, 0, 1024)
        End If
        Return Proto_Response.PROTO_OK
    End Function

    Private Shared Sub dropBytes()
        ' Drops everything before the first 0x4D, but only if a 0x45 appears anywhere after
        ' it. With no 0x4D at all, the buffer is emptied.
        Dim idx As Integer = rx_buf.IndexOf(CByte(&H4D))

        If idx <> -1 Then
            Dim idx2 As Integer = rx_buf.IndexOf(CByte(&H45), idx)
            'Preamble found
            If idx2 <> -1 Then
                rx_buf.RemoveRange(0, idx)
            End If
        Else
            rx_buf.Clear()
        End If
    End Sub

    Private Function ReadBytes(ByVal count As Integer) As Byte()
        Dim idx As Integer = 0
        Dim retArr(count - 1) As Byte

        If s_port.IsOpen = False Then
            Return retArr
        End If

        While (idx < count)
            Try
                ' Loops until exactly count bytes are read. On a closed port or an IOException,
                ' which also drops the port, the unread tail is left zero.
                idx += s_port.Read(retArr, idx, count - idx)
            Catch ex As InvalidOperationException
                Return retArr
            Catch ex As IO.IOException
                Disconnect()
                Return retArr
            End Try
        End While
        Return retArr
    End Function

    Sub s_port_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles s_port.DataReceived
        Dim preambleOffset As Integer = 0
        Dim cmd_size As UInt16 = 0
        Dim ready As Boolean = False
        Dim size As UInt16
        Dim strBuf As String

        ' DataReceived runs on a worker thread, and this pause gives the rest of the frame
        ' time to arrive before BytesToRead is sampled.
        Threading.Thread.Sleep(50)
        'make sure port is open, adds slight delay to insure everything is in the buffer
        If s_port.IsOpen = False Then
            Return
        End If
        Try
            size = CUShort(s_port.BytesToRead)
        Catch ex As InvalidOperationException
            'nop
        Catch ex As IO.IOException
            Call Disconnect()
        End Try

        'If there is at least the 5 bytes of the minimum command frame read them
        If size < 5 Then
            Return
        End If


        ' Only the 5-byte header is read first. rx_buf(4) is then the command byte and
        ' rx_buf(5) the first payload byte.
        rx_buf.AddRange(ReadBytes(5))
        strBuf = String.Join(" ", rx_buf)
        Debug.WriteLine("Read: " & strBuf.Length & " " & strBuf)

        If ConnectionStatus <> ConnectionStatusCode.LiveMode Then
            dropBytes()
            ' Bytes dropped before the preamble are made up from the port. With no preamble at
            ' all, the reply is awaited in the next data.
            If rx_buf.Count = 0 Then Return
            rx_buf.AddRange(ReadBytes(5 - rx_buf.Count))
        End If
        'A reply came, so the timeout is off until the next send
        comm_timer.Change(Timeout.Infinite, 0)

        strBuf = String.Join(" ", rx_buf)
        Debug.WriteLine("After discarding " & preambleOffset & " " & strBuf)

        'Where do I find myself?
        cmd_size = 0
        ready = False

        ' In live mode no preamble search is done. The 5 bytes already read plus 60 more make
        ' the 65-byte frame. The string is built with the port encoding, so Chars(47) lines up
        ' with byte 47 only for a single-byte encoding.
        If ConnectionStatus = ConnectionStatusCode.LiveMode Then
            ready = True
            cmd_size = Command_Size.RSP_RT_SIZE
            rx_buf.AddRange(ReadBytes(cmd_size - 5))
            Buffer.RealTime = s_port.Encoding.GetString(rx_buf.ToArray)

            ' A frame whose byte 47 is not 0x3F is not raised to listeners.
            If Asc(Buffer.RealTime.Chars(47)) = &H3F Then
                'Data is in live mode
                ConnectionStatus = ConnectionStatusCode.LiveMode
                RaiseEvent LiveModeDataReceived()
            Else
                Debug.Write("Error!!!!")
            End If
        Else
            'Buffer is composed of frames of data, max 256 bytes per frame
            'initial preamble lock is established; I think a new frame starts somewhere here; hence "ready" is declared now true (?)
            Select Case rx_buf(4)
                Case Proto_Commands.CHECK_PRODUCT_RSP
                    cmd_size = Command_Size.RSP_CHECK_PRODUCT_SIZE
                    'New sequence for the packets with crc without renumeration
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    ready = True
                    If rx_buf(5) = 0 Then
                        'Update status
                        ConnectionStatus = ConnectionStatusCode.Connected
                        ' commsLocked is still True here, so both this map request and the
                        ' forced RT request below land in task_Q in that order. The map
                        ' request goes out first, when the lock is released at the end of this
                        ' handler. Without force the RT request would be discarded.
                        getFullMap()
                        'Get RT frame -> This forces the device into live mode
                        getRTFrame(True)
                    Else
                        'Update status
                        ConnectionStatus = ConnectionStatusCode.Disconnected
                        s_port.Close()
                        OnDeviceConnectionFailed()
                    End If
                Case Proto_Commands.GET_FULL_MAP_RSP
                    'calc command size
                    cmd_size = Command_Size.RSP_GET_FULL_MAP_SIZE
                    ' 5 header bytes plus 321 give 326. Skipping the status byte at index 5
                    ' leaves 320 map bytes, from index 6 to 325.
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    'new sequence for the frames without ORed address
                    ready = True
                    mapReceived(rx_buf.GetRange(6, cmd_size - 1).ToArray, cmd_size - 1)
                Case Proto_Commands.SET_MAP_PART_DATA_RSP
                    cmd_size = Command_Size.RSP_SET_MAP_PART_DATA_SIZE
                    'New sequence for the frames without ORed address
                    ready = True
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    ' A non-zero status byte means the device refused the write.
                    If rx_buf(5) Then
                        MsgBox("Could not perform operation. Try again please", MsgBoxStyle.Information)
                    End If
                Case Proto_Commands.SET_MAP_FULL_DATA_RSP
                    cmd_size = Command_Size.RSP_SET_MAP_FULL_DATA_SIZE
                    'New sequence for the frames without ORed address
                    ready = True
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    If rx_buf(5) Then
                        MsgBox("Could not perform operation. Try again please", MsgBoxStyle.Information)
                    End If
                Case Proto_Commands.SET_BURN_LOAD_DATA_RSP
                    cmd_size = Command_Size.RSP_SET_BURN_LOAD_DATA_SIZE
                    'New sequence for the frames without ORed address
                    ready = True
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    If rx_buf(5) Then
                        MsgBox("Could not perform operation. Try again please", MsgBoxStyle.Information)
                    End If
                Case Proto_Commands.SET_BURN_RPM_DATA_RSP
                    cmd_size = Command_Size.RSP_SET_BURN_RPM_DATA_SIZE
                    'New sequence for the frames without ORed address
                    ready = True
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    If rx_buf(5) Then
                        MsgBox("Could not perform operation. Try again please", MsgBoxStyle.Information)
                    End If
                Case Proto_Commands.STORE_MAP_RSP
                    cmd_size = Command_Size.RSP_STORE_MAP_RSP
                    'New sequence for the frames without ORed address
                    ready = True
                    rx_buf.AddRange(ReadBytes(cmd_size))
                    If rx_buf(5) Then
                        MsgBox("Could not perform operation. Try again please", MsgBoxStyle.Information)
                    End If
                Case Else
                    'New sequence for the frames without ORed address
                    ready = True
            End Select
        End If

        'Discard the rest of the data in the buffer
        Try
            ' Any bytes after the parsed payload are thrown away, and no checksum is checked
            ' on replies. A second frame arriving in the same event is lost.
            s_port.DiscardInBuffer()
        Catch ex As InvalidOperationException
            'nop
        Catch ex As IO.IOException
            Call Disconnect()
        End Try


        ' Every branch above sets ready, including unknown command codes, so the lock is
        ' always released and the next queued command sent. The queue only drains from here,
        ' one command per received reply.
        If ready = True Then
            rx_buf.Clear()
            commsLocked = False
            'Deque

            If task_Q.Count > 0 Then
                ' This handler is off the UI thread. The setting turns the cross-thread check
                ' off for every control in the process, so the status label can be written
                ' here.
                Control.CheckForIllegalCrossThreadCalls = False
                mainClass.tsCommsToGo.Text = " Bytes Left: " & task_Q.Count

                Dim dequedTask As QueuedTask_T
                SyncLock task_Q
                    ' Disconnect, on another thread, may have emptied the queue since it was counted.
                    If task_Q.Count = 0 Then Return
                    dequedTask = task_Q.Dequeue
                End SyncLock


                SendCommand(dequedTask.command, dequedTask.data, dequedTask.size, False)
                Console.WriteLine("Writes to make remaning: " & task_Q.Count)

            Else
                mainClass.tsCommsToGo.Text = ""
            End If
        End If
    End Sub

    Private Sub OnDeviceConnectionFailed()
        rx_buf.Clear()
        RaiseEvent DeviceConnectionFailed()
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The port is closed only while connected. The port object itself is left
                ' undisposed.
                If IsConnected Then
                    'disconnect 's_port'
                    s_port.Close()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

#Region " Comand Interface "
    'Letting the device know this is the live mode
    Public Sub getRTFrame(ByVal force As Boolean)
        Dim dummyArr(0) As Byte
        SendCommand(Proto_Commands.RT_REQ, dummyArr, 0, force)
    End Sub

    'Full Map Read
    Public Sub getFullMap()
        Dim dummyArr(0) As Byte
        SendCommand(Proto_Commands.GET_FULL_MAP_REQ, dummyArr, 0, False)

    End Sub

    Public Sub mapReceived(ByVal map() As Byte, ByVal size As Integer)
        ControllersMap.StoreMap(map)
        'The Serial Port returned the command status
        RaiseEvent ControllersMapRead()

    End Sub

    Public Sub writeMapCell(ByVal CellID As Integer, ByVal Adv_Value As Integer)
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        ' CByte throws OverflowException for values outside 0 to 255.
        tmp.Add(CByte(CellID))
        tmp.Add(CByte(Adv_Value))

        tmp2 = tmp.GetRange(0, 2).ToArray

        SendCommand(Proto_Commands.SET_MAP_PART_DATA_REQ, tmp2, 2, False)
    End Sub

    Public Sub writeMapFullData(ByVal map() As Byte, ByVal size As Integer)
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        tmp.AddRange(map)

        ' size may not exceed map's length, or GetRange throws.
        tmp2 = tmp.GetRange(0, size).ToArray

        SendCommand(Proto_Commands.SET_MAP_FULL_DATA_REQ, tmp2, size, False)
    End Sub

    Public Sub writeLoadCell(ByVal idx As Integer, ByVal loadValue As UInt16)
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        tmp.Add(CByte(idx))
        tmp.AddRange(BitConverter.GetBytes(loadValue))
        tmp2 = tmp.GetRange(0, 3).ToArray

        SendCommand(Proto_Commands.SET_BURN_LOAD_DATA_REQ, tmp2, 3, False)
    End Sub

    Public Sub writeRPMCell(ByVal idx As Integer, ByVal rpmValue As UInt16)
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        tmp.Add(CByte(idx))
        tmp.AddRange(BitConverter.GetBytes(rpmValue))
        tmp2 = tmp.GetRange(0, 3).ToArray

        SendCommand(Proto_Commands.SET_BURN_RPM_DATA_REQ, tmp2, 3, False)
    End Sub

    Public Sub burnMap()
        Dim dummyArr(0) As Byte

        SendCommand(Proto_Commands.STORE_MAP_REQ, dummyArr, 0, False)
    End Sub
#End Region

#Region "New Protocol"
    'params
    Structure RPM_Limits
        Dim hard As UInt16
        Dim soft As UInt16
        Dim launch As UInt16
        Dim shiftLight As UInt16
    End Structure
    Public rpmLimits As RPM_Limits

    Structure LoadAndTriggerModes
        Dim loadMode As Byte
        Dim triggerMode As Byte
    End Structure
    Public modes As LoadAndTriggerModes

    Structure AuxValues
        Dim triggerValue As UInt16
        Dim hyst As UInt16
        Dim trigger As Byte
    End Structure
    Public auxVals As AuxValues

    Public Sub setAndBurnRPMLimits()
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        ' Payload order is hard, soft, launch, shift light, two bytes each: 8 bytes.
        tmp.AddRange(BitConverter.GetBytes(rpmLimits.hard))
        tmp.AddRange(BitConverter.GetBytes(rpmLimits.soft))
        tmp.AddRange(BitConverter.GetBytes(rpmLimits.launch))
        tmp.AddRange(BitConverter.GetBytes(rpmLimits.shiftLight))
        tmp2 = tmp.GetRange(0, 8).ToArray

        SendCommand(Proto_Commands.SET_BURN_RPM_VALUES_REQ, tmp2, 8, False)
    End Sub

    Public Sub setAndBurnModes()
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        tmp.Add(modes.loadMode)
        tmp.Add(modes.triggerMode)
        tmp2 = tmp.GetRange(0, 2).ToArray

        SendCommand(Proto_Commands.SET_BURN_LOAD_AND_TRIGGER_MODES_REQ, tmp2, 2, False)
    End Sub

    Public Sub setAndBurnAuxVals()
        Dim tmp As New Generic.List(Of Byte)
        Dim tmp2() As Byte

        ' Payload is trigger value, hysteresis (two bytes each), then trigger: 5 bytes.
        tmp.AddRange(BitConverter.GetBytes(auxVals.triggerValue))
        tmp.AddRange(BitConverter.GetBytes(auxVals.hyst))
        tmp.Add(auxVals.trigger)
        tmp2 = tmp.GetRange(0, 5).ToArray

        SendCommand(Proto_Commands.SET_BURN_AUX_INFO_REQ, tmp2, 5, False)
    End Sub

#End Region

End Class
