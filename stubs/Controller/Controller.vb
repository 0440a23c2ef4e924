' Stand-in for the ignition controller, a device that is not here: not the real firmware. It
' answers the serial protocol that Comms speaks, on standard input and output, which socat
' joins to a pseudo-terminal that the program opens as its port. Each request changes its own
' map and settings, and the next map read or live frame is computed from them.
' Run with --refuse to answer the product check with a non-zero status.
Module Controller

    Dim loadBins(15) As UShort
    Dim speedBins(15) As UShort
    Dim advances(255) As Byte
    Dim storedAdvances(255) As Byte
    Dim hardCut As UShort = 7500
    Dim softCut As UShort = 7200
    Dim launchRpm As UShort = 4000
    Dim shiftLight As UShort = 6500
    Dim loadMode As Byte = 3
    Dim triggerMode As Byte = 0
    Dim auxTriggerPoint As UShort = 3000
    Dim auxHysteresis As UShort = 200
    Dim auxTrigger As Byte = 0
    Dim frameCount As Integer
    Dim input As IO.Stream = Console.OpenStandardInput()
    Dim output As IO.Stream = Console.OpenStandardOutput()

    Sub Main(args As String())
        Dim refuse As Boolean = args.Contains("--refuse")
        For i = 0 To 15
            loadBins(i) = CUShort(10 + i * 6)
            speedBins(i) = CUShort(500 + i * 500)
        Next
        For i = 0 To 255
            advances(i) = CByte(10 + (i Mod 16) * 2 + i \ 16)
        Next
        Array.Copy(advances, storedAdvances, 256)

        Do
            Dim first = input.ReadByte()
            If first = -1 Then Exit Do
            If first = &H32 Then
                output.Write(LiveFrame(), 0, 65)
            ElseIf first = &H4D AndAlso input.ReadByte() = &H45 Then
                ' Size, command, payload and checksum, as Comms.SendCommand frames them.
                Dim size = input.ReadByte() Or (input.ReadByte() << 8)
                Dim body = ReadExactly(size + 3)
                Dim command = body(0)
                Dim p = body.Skip(1).Take(size).ToArray()
                Dim crc = Checksum(body, size + 1)
                Dim status As Byte = 0
                Dim reply As New List(Of Byte)
                If body(size + 1) <> (crc And &HFF) OrElse body(size + 2) <> (crc >> 8) Then
                    status = 1
                Else
                    Select Case command
                        Case &H0 ' SET_MAP_PART_DATA: cell, advance
                            advances(p(0)) = p(1)
                        Case &H2 ' SET_MAP_FULL_DATA: 256 advances
                            Array.Copy(p, advances, 256)
                        Case &H4 ' SET_BURN_LOAD_DATA: index, value
                            loadBins(p(0)) = BitConverter.ToUInt16(p, 1)
                        Case &H6 ' SET_BURN_RPM_DATA: index, value
                            speedBins(p(0)) = BitConverter.ToUInt16(p, 1)
                        Case &H8 ' GET_FULL_MAP: load bins, speed bins, advances
                            For i = 0 To 15
                                reply.AddRange(BitConverter.GetBytes(loadBins(i)))
                            Next
                            For i = 0 To 15
                                reply.AddRange(BitConverter.GetBytes(speedBins(i)))
                            Next
                            reply.AddRange(advances)
                        Case &HA ' STORE_MAP
                            Array.Copy(advances, storedAdvances, 256)
                        Case &HC ' SET_BURN_RPM_VALUES: hard, soft, launch, shift light
                            hardCut = BitConverter.ToUInt16(p, 0)
                            softCut = BitConverter.ToUInt16(p, 2)
                            launchRpm = BitConverter.ToUInt16(p, 4)
                            shiftLight = BitConverter.ToUInt16(p, 6)
                        Case &HE ' CHECK_PRODUCT
                            status = If(refuse, CByte(1), CByte(0))
                        Case &H10 ' SET_BURN_LOAD_AND_TRIGGER_MODES: load mode, trigger mode
                            loadMode = p(0)
                            triggerMode = p(1)
                        Case &H12 ' SET_BURN_AUX_INFO: trigger value, hysteresis, trigger
                            auxTriggerPoint = BitConverter.ToUInt16(p, 0)
                            auxHysteresis = BitConverter.ToUInt16(p, 2)
                            auxTrigger = p(4)
                        Case Else
                            status = 1
                    End Select
                End If
                Console.Error.WriteLine("request {0:X2} [{1}] status {2}", command, String.Join(" ", p), status)
                reply.Insert(0, status)
                Dim header = New Byte() {&H4D, &H45, CByte(reply.Count And &HFF), CByte(reply.Count >> 8), CByte(command + 1)}
                output.Write(header.Concat(reply).ToArray(), 0, 5 + reply.Count)
            End If
            output.Flush()
        Loop
    End Sub

    Function ReadExactly(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        input.ReadExactly(buffer, 0, count)
        Return buffer
    End Function

    ' The two running sums mod 255 of Comms.ComputeCrc, high sum in the high byte.
    Function Checksum(data As Byte(), size As Integer) As Integer
        Dim low, high As Integer
        For i = 0 To size - 1
            low = (low + data(i)) Mod 255
            high = (high + low) Mod 255
        Next
        Return (high << 8) Or low
    End Function

    ' Index of the bin nearest to value.
    Function Nearest(bins As UShort(), value As Integer) As Integer
        Dim best = 0
        For i = 1 To 15
            If Math.Abs(bins(i) - value) < Math.Abs(bins(best) - value) Then best = i
        Next
        Return best
    End Function

    Sub PutWord(frame As Byte(), offset As Integer, value As Integer)
        frame(offset) = CByte(value And &HFF)
        frame(offset + 1) = CByte((value >> 8) And &HFF)
    End Sub

    ' The 65-byte live frame at the offsets that frmMain.Update_Dash reads. Rpm and load drift
    ' from frame to frame.
    Function LiveFrame() As Byte()
        Dim frame(64) As Byte
        frameCount += 1
        Dim rpm = CInt(3000 + 400 * Math.Sin(frameCount / 10))
        Dim load = CInt(40 + 10 * Math.Cos(frameCount / 15))
        PutWord(frame, 0, rpm)
        frame(2) = CByte(load)
        frame(3) = advances(Nearest(loadBins, load) * 16 + Nearest(speedBins, rpm))
        frame(4) = 0 ' lost sync count
        frame(7) = 10 ' base offset angle
        frame(19) = auxTrigger
        PutWord(frame, 20, 100) ' throttle closed
        PutWord(frame, 22, 900) ' throttle open
        PutWord(frame, 24, load * 1023 \ 100) ' load input
        frame(28) = loadMode
        PutWord(frame, 29, hardCut)
        PutWord(frame, 31, softCut)
        PutWord(frame, 43, auxTriggerPoint)
        PutWord(frame, 45, auxHysteresis)
        frame(47) = &H3F
        PutWord(frame, 56, shiftLight)
        frame(58) = triggerMode
        PutWord(frame, 63, launchRpm)
        Return frame
    End Function

End Module
