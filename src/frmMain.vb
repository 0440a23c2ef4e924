''' <summary>
''' Main window of a desktop tuner for a serial-connected engine controller. It opens the chosen COM
''' port through a Comms object and polls it on a timer for live frames, which it shows on three
''' drawn gauges and a set of labels. It also edits a 16×16 ignition advance table with its load and
''' speed bins. Comms events reach handlers that Invoke a matching method on the form's thread: a
''' live frame ends in Update_Dash, which decodes Buffer.RealTime, copies the limits, aux values and
''' modes back into ecuComms, and moves the table cursor. A map read from the controller rebuilds
''' DGVMap and the 3D graph through Visualise_Map. Edits go out cell by cell or as a whole 256-byte
''' map and are made permanent with btnBurnMap; maps can also be saved to or loaded from INI files,
''' or brought in through MJImport.
''' </summary>
Public Class frmMain
    Const Version As String = "Professional Edition"
    ''' <summary>
    ''' Millivolts per kPa, used by load modes 4 and 5 to turn the load-sensor voltage into
    ''' pressure: 2.5 V gives 2500 / 15.46 ≈ 162 kPa.
    ''' </summary>
    Const mv_per_KPA = 15.46
    Const CheckSum_Position = 356
    Const Timeout_Time = 100
    ''' <summary>
    ''' Set back to zero by Flash_RXTX each time a live frame is shown.
    ''' </summary>
    Dim Timeout_Counter As Integer

    ''' <summary>
    ''' Holds maps opened from INI files. It is displayed and can be written to the controller, but
    ''' it is a separate object from ecuComms.ControllersMap, which holds what was last read from
    ''' the controller.
    ''' </summary>
    Dim SystemsMap As New Map
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the connection, map-read and live-data
    ''' events of this object.
    ''' </summary>
    Private WithEvents ecuComms As New Comms
    ''' <summary>
    ''' Load-mode code taken from byte 28 of the last live frame; Save_Map_To_File also writes it as
    ''' Load_Mode.
    ''' </summary>
    Dim RunningLoadMode As Integer

    'declare the instances of each gauge you want to use
    Dim bm As Bitmap
    Dim RPMGauge As Gauge
    Dim AdvanceGauge As Gauge
    Dim LoadGauge As Gauge

    ''' <summary>
    ''' Built again by Draw3DMap each time a map is visualised. It is Nothing until the first map
    ''' arrives, which is why the mouse and key code checks it before use.
    ''' </summary>
    Dim graph As graph3D   ' We will draw in a PictureBox using this object.
    Dim wireframe As Boolean = False
    ''' <summary>
    ''' Last mouse position over picGraph; drag rotation uses only the change from this point.
    ''' </summary>
    Dim previousX As Integer
    Dim previousY As Integer
    ''' <summary>
    ''' Button held down over picGraph. It is reset to None on mouse-up, so moving the mouse without
    ''' a press rotates nothing.
    ''' </summary>
    Dim pressedButton As MouseButtons
    ''' <summary>
    ''' Bin position of the 3D graph cursor, changed by Cursor_Move.
    ''' </summary>
    Dim Cursor_PositionX As Integer
    Dim Cursor_PositionY As Integer

    ''' <summary>
    ''' ANSI Win32 INI-file calls, used by ReadINI and WriteIni to read and write map files.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Long

    ''' <summary>
    ''' Shows the comms progress bar for any nonzero value and hides it at zero. PBVALUE must lie
    ''' within the bar's Minimum and Maximum, or setting Value throws.
    ''' </summary>
    Public Sub SetPBVal(ByVal PBVALUE As Integer)

        tsCommsProgress.Value = PBVALUE
        If PBVALUE = 0 Then
            tsCommsProgress.Visible = False
        Else
            tsCommsProgress.Visible = True
        End If

    End Sub

    '#********************************************************************************************
    '#
    ' This sub loads all the functionality for the connection setup form.
    '#
    '#********************************************************************************************

    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Configure drop down lists.
        cmbPort.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
        ' Restores the last port saved by cmbPort_SelectedIndexChanged; if that assignment throws,
        ' the first listed port is chosen instead.
        Try
            cmbPort.SelectedItem = My.Settings.CommPortName
        Catch ex As Exception
            cmbPort.SelectedIndex = 0
        End Try


        ' The gauges must exist before the first live frame, because Update_Dash calls them
        ' without checking.
        Prep_DashBoard()
        Prep_Version()

    End Sub

    Public Sub Prep_Version()

        ' Appends the edition name to whatever caption the designer set.
        Me.Text &= " " & Version

    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If ecuComms IsNot Nothing Then ecuComms.Dispose()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    '* Comms Events
    Private Sub OnDeviceConnectionFailed() Handles ecuComms.DeviceConnectionFailed
        ' Invoke runs the named method on the thread that owns the form's controls and waits for
        ' it to finish, whatever thread raised the event. All four event handlers here use this
        ' pattern because each of their methods touches controls.
        Invoke(New VoidHandler(AddressOf DeviceConnectionFailedDelegate))
    End Sub
    Private Sub OnConnectionStatusChanged() Handles ecuComms.ConnectionStatusChanged
        Invoke(New VoidHandler(AddressOf ConnectionStatusChangedDelegate))
    End Sub
    Private Sub OnControllersMapRead() Handles ecuComms.ControllersMapRead
        Invoke(New VoidHandler(AddressOf ControllersMapReadDelegate))
    End Sub
    Private Sub OnLiveModeDataReceived() Handles ecuComms.LiveModeDataReceived
        Invoke(New VoidHandler(AddressOf LiveModeDataReceivedDelegate))
    End Sub

    '* Comms Event Handlers
    Private Sub DeviceConnectionFailedDelegate()
        ' Puts the caption back so the next TSConnect click tries to connect again.
        TSConnect.Text = "Connect"
        MsgBox("OBVERIA Not Found. Please check commport settings and try again.", , )

    End Sub
    Private Sub ConnectionStatusChangedDelegate()

        ' Maps each connection state to the status label text. DGVMap_KeyUp compares this label
        ' with "Live Mode", so changing that text here also changes when map edits are accepted.
        Select Case ecuComms.ConnectionStatus
            Case Comms.ConnectionStatusCode.Disconnected
                lblConnectionStatus.Text = "NOT CONNECTED"
                TSConnect.Text = "Connect"
            Case Comms.ConnectionStatusCode.Connected
                lblConnectionStatus.Text = "Connection Established..."
                ' Once connected, map reading is allowed, the display tabs appear and tmrRT starts
                ' polling for live frames.
                btnReadMap.Enabled = True

                TabDisplay.Visible = True

                tmrRT.Enabled = True
            Case Comms.ConnectionStatusCode.Connecting
                lblConnectionStatus.Text = "Attempting to Connect...."
            Case Comms.ConnectionStatusCode.LiveMode
                lblConnectionStatus.Text = "Live Mode"
            Case Comms.ConnectionStatusCode.ConfigMode
                lblConnectionStatus.Text = "Sending Changes..."
        End Select

    End Sub
    Private Sub ControllersMapReadDelegate()

        ' Rebuilds the grid and the 3D graph from the map that comms has just read.
        Visualise_Map(ecuComms.ControllersMap)

    End Sub
    Private Sub LiveModeDataReceivedDelegate()
        ' Each live frame refreshes the dashboard first, then toggles the RX/TX indicator.
        Update_Dash()
        Flash_RXTX()
    End Sub
    '*

    Private Sub TSConnect_Click(sender As System.Object, e As System.EventArgs) Handles TSConnect.Click
        ' Without a port name nothing is attempted and the connection state stays as it was.
        If cmbPort.Text = "" Then
            MsgBox("Please choose a comm port first.", MsgBoxStyle.Information, )
            Exit Sub

        End If

        If ecuComms.IsConnected = False Then

            ' Windows-1252 is a single-byte code page, so each received byte becomes one
            ' character, and ConvToStr reads each byte back with Asc.
            If Not ecuComms.Connect(Me, cmbPort.SelectedItem, System.Text.Encoding.GetEncoding(1252)) Then
                lblConnectionStatus.Text = "Unable to Connect to " & cmbPort.SelectedItem
            Else
                TSConnect.Text = "Disconnect"
            End If

        Else
            ecuComms.Disconnect()
            TSConnect.Text = "Connect"
        End If

        ' The port list is locked while a connection is open and unlocked after a disconnect or a
        ' failed connect.
        cmbPort.Enabled = Not ecuComms.IsConnected
    End Sub

    Private Sub cmbPort_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPort.SelectedIndexChanged

        ' Saved on every change, so frmMain_Load reselects this port on the next start.
        My.Settings.CommPortName = cmbPort.Text
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Switches the indicator between gray and green on each call, so it blinks for as long as
    ''' frames keep arriving. It also clears Timeout_Counter.
    ''' </summary>
    Sub Flash_RXTX()

        tsRXTX.Visible = True

        If tsRXTX.BackColor = Color.LightGray Then
            tsRXTX.BackColor = Color.LightGreen
        Else
            tsRXTX.BackColor = Color.LightGray
        End If

        Timeout_Counter = 0

    End Sub

    Private Sub tmrRT_Tick(sender As System.Object, e As System.EventArgs) Handles tmrRT.Tick

        ' Requests one realtime frame per tick. When that frame arrives it raises
        ' LiveModeDataReceived, which leads to Update_Dash.
        ecuComms.getRTFrame(False)


    End Sub
    ''' <summary>
    ''' Asks for a value with Def_Value as the default. It accepts only numeric input within
    ''' Capt_Min to Capt_Max inclusive, stores it in the field picked by Control_Code and sends that
    ''' group at once. For example, "K" with 7000 sets rpmLimits.hard and calls setAndBurnRPMLimits.
    ''' A code not listed passes the checks but changes nothing.
    ''' </summary>
    Sub Change_Setting(ByVal Def_Value As Integer, ByVal Capt_Min As Integer, ByVal Capt_Max As Integer, ByVal Control_Code As String)

        Dim Entered_Value As String
        Dim Copy_Byte As Integer

        Entered_Value = InputBox("Please enter new value between" & Str(Capt_Min) & " -" & Str(Capt_Max) & ".", , Str(Def_Value))
        ' Non-numeric text, including the empty string that Cancel returns, shows an error and
        ' leaves every setting unchanged.
        If IsNumeric(Entered_Value) Then Copy_Byte = Val(Entered_Value) Else MsgBox("Value entered not Numberic!", MsgBoxStyle.Critical) : Exit Sub

        ' Both bounds are inclusive, so for the RPM limits 3000 and 12000 are each accepted.
        If Copy_Byte < Capt_Min Or Copy_Byte > Capt_Max Then
            MsgBox("Value entered outside range!", MsgBoxStyle.Critical)
        Else
            Select Case Control_Code
                Case "K"
                    ecuComms.rpmLimits.hard = Copy_Byte
                    ecuComms.setAndBurnRPMLimits()
                Case "L"
                    ecuComms.rpmLimits.soft = Copy_Byte
                    ecuComms.setAndBurnRPMLimits()
                Case "O"
                    ecuComms.rpmLimits.launch = Copy_Byte
                    ecuComms.setAndBurnRPMLimits()
                Case "V"
                    ecuComms.rpmLimits.shiftLight = Copy_Byte
                    ecuComms.setAndBurnRPMLimits()
                Case "z"
                    ecuComms.auxVals.hyst = Copy_Byte
                    ecuComms.setAndBurnAuxVals()
                Case "s"
                    ecuComms.auxVals.triggerValue = Copy_Byte
                    ecuComms.setAndBurnAuxVals()
            End Select


        End If

    End Sub

    ''' <summary>
    ''' Decodes the latest frame in Buffer.RealTime into labels, progress bars and gauges. Each
    ''' element of that frame is one byte held as a character, and 16-bit values are stored low byte
    ''' first. It also copies the limits, aux values and modes into ecuComms so the next
    ''' set-and-burn call sends current values. Finally it moves the grid cursor and redraws the
    ''' gauges.
    ''' </summary>
    Sub Update_Dash()
        Dim Temp_Load_Volts

        ' The two-argument ConvToStr joins a low and a high byte: bytes 184 and 11 give 184 + 256
        ' × 11 = 3000 RPM.
        lblEngineRPM.Text = ConvToStr(Buffer.RealTime(0), Buffer.RealTime(1))
        lblEngineLoad.Text = ConvToStr(Buffer.RealTime(2))
        lblEngineAdvance.Text = ConvToStr(Buffer.RealTime(3))

        lblHardCut.Text = ConvToStr(Buffer.RealTime(29), Buffer.RealTime(30))
        lblSoftCut.Text = ConvToStr(Buffer.RealTime(31), Buffer.RealTime(32))
        lblLaunchRPM.Text = ConvToStr(Buffer.RealTime(63), Buffer.RealTime(64))

        ' The limits are refreshed from every frame. So when Change_Setting alters one of them
        ' before setAndBurnRPMLimits, the others carry the values the controller last reported.
        ' Str puts a leading space before the number, which UInt16.Parse accepts by default.
        ecuComms.rpmLimits.hard = UInt16.Parse(lblHardCut.Text)
        ecuComms.rpmLimits.soft = UInt16.Parse(lblSoftCut.Text)
        ecuComms.rpmLimits.launch = UInt16.Parse(lblLaunchRPM.Text)

        ' Raw 16-bit count from bytes 24–25, scaled so 1024 counts equal 5: 512 gives 512 / 1024 ×
        ' 5 = 2.5, shown as 2.5 and put on pbLoadVolts as 250.
        Temp_Load_Volts = Val(ConvToStr(Buffer.RealTime(24), Buffer.RealTime(25)))
        Temp_Load_Volts = Math.Round(Temp_Load_Volts / 1024 * 5, 2)
        lblLoadVolts.Text = Temp_Load_Volts

        pbLoadVolts.Value = Temp_Load_Volts * 100

        ' Update the load mode stuff.
        RunningLoadMode = Asc(Buffer.RealTime(28))
        ' Each load mode shows or hides the MAP, TPS and load-voltage cover labels. It also sets
        ' the load gauge captions and the grid's first column header to name what the load axis
        ' measures.
        Select Case RunningLoadMode
            Case 0  ' Throttle Position
                lblLoadMode.Text = "Throttle Position"

                lblTPSPercent.Text = ConvToStr(Buffer.RealTime(2))
                pbTPSPercent.Value = Asc(Buffer.RealTime(2))


                ' Compares two 16-bit values from bytes 20–21 and 22–23; when they are equal, the
                ' not-calibrated warning is shown.
                If ConvToStr(Buffer.RealTime(20), Buffer.RealTime(21)) = ConvToStr(Buffer.RealTime(22), Buffer.RealTime(23)) Then
                    lblTPSNotCalibrated.Visible = True
                Else
                    lblTPSNotCalibrated.Visible = False
                End If

                lblMAPHide.Visible = True

                lblTPSHide.Visible = False
                lblLoadVHider.Visible = False
                LoadGauge.SetValue(Val(lblEngineLoad.Text))
                LoadGauge.SetLine3("THROTTLE")
                LoadGauge.SetLine2(lblEngineLoad.Text & "%")
                DGVMap.Columns(0).HeaderText = "TPS"


            ' Mode 1 only switches the labels; the load gauge and the grid header keep whatever
            ' they showed last.
            Case 1  ' External MAP Sensor
                lblLoadMode.Text = "External MAP"
                lblMAPHide.Visible = False
                lblTPSHide.Visible = True
                lblLoadVHider.Visible = False

            Case 2  ' 2D Mode
                lblLoadMode.Text = "2D Mode"
                lblMAPHide.Visible = True
                lblTPSHide.Visible = True
                lblLoadVHider.Visible = True
                DGVMap.Columns(0).HeaderText = "--"
                ' In 2D mode the load gauge is not redrawn at the end of this method, so only its
                ' stored caption changes.
                LoadGauge.SetLine2("2D MODE")

            Case 3  ' Internal 21psi MAP Sensor
                lblLoadMode.Text = "Internal 21psi MAP"
                ' Mode 3 shows the load byte directly as kPa, on both the label and the progress
                ' bar.
                lblLoadMAPKPa.Text = lblEngineLoad.Text
                pbLOADMAPKPa.Value = Val(lblLoadMAPKPa.Text)
                lblLoadVHider.Visible = False
                lblMAPHide.Visible = False
                lblTPSHide.Visible = True
                LoadGauge.SetValue(Val(lblEngineLoad.Text))
                LoadGauge.SetLine3("INTERNAL MAP")
                LoadGauge.SetLine2(lblEngineLoad.Text & " KPa")
                DGVMap.Columns(0).HeaderText = "KPa"

            Case 4 ' Internal 3bar (30psi) MAP Sensor
                lblLoadMode.Text = "External 3BAR"
                lblMAPHide.Visible = False
                lblTPSHide.Visible = True
                lblLoadVHider.Visible = False

                ' Modes 4 and 5 compute pressure from the load voltage found above: 2.5 V × 1000 /
                ' 15.46 = 161.7, rounded to 162 kPa.
                lblLoadMAPKPa.Text = Math.Round((Temp_Load_Volts * 1000) / mv_per_KPA, 0)
                pbLOADMAPKPa.Value = Val(lblLoadMAPKPa.Text)
                LoadGauge.SetLine3("3-BAR MAP")

                LoadGauge.SetValue(Val(lblLoadMAPKPa.Text))
                LoadGauge.SetLine2(lblLoadMAPKPa.Text & " KPa")
                DGVMap.Columns(0).HeaderText = "LOAD"
            Case 5 'Generic MAP (Slow) Mode
                lblLoadMode.Text = "External MAP"
                lblMAPHide.Visible = False
                lblTPSHide.Visible = True
                lblLoadVHider.Visible = False

                lblLoadMAPKPa.Text = Math.Round((Temp_Load_Volts * 1000) / mv_per_KPA, 0)
                pbLOADMAPKPa.Value = Val(lblLoadMAPKPa.Text)
                LoadGauge.SetLine3("GENERIC MAP")

                LoadGauge.SetValue(Val(lblLoadMAPKPa.Text))
                LoadGauge.SetLine2(lblLoadMAPKPa.Text & " KPa")
                DGVMap.Columns(0).HeaderText = "LOAD"
        End Select


        ' Asc returns a number, and comparing it with the string "0" converts the string to a
        ' number. This test therefore matches a trigger-mode byte of 0, the code btnTM3614 sends;
        ' the next two tests match 1 and 3, sent by btnTM602 and btnTM3616. Codes 2, 4 and 5 leave
        ' all three buttons gray.
        If Asc(Buffer.RealTime(58)) = "0" Then
            btnTM3614.BackColor = Color.BlueViolet
        Else
            btnTM3614.BackColor = Color.LightGray
        End If

        If Asc(Buffer.RealTime(58)) = "1" Then
            btnTM602.BackColor = Color.BlueViolet
        Else
            btnTM602.BackColor = Color.LightGray
        End If

        If Asc(Buffer.RealTime(58)) = "3" Then
            btnTM3616.BackColor = Color.BlueViolet
        Else
            btnTM3616.BackColor = Color.LightGray
        End If
        lblShiftLightRPM.Text = ConvToStr(Buffer.RealTime(56), Buffer.RealTime(57))
        ecuComms.rpmLimits.shiftLight = UInt16.Parse(lblShiftLightRPM.Text)
        lblAuxTriggerPoint.Text = ConvToStr(Buffer.RealTime(43), Buffer.RealTime(44))
        lblAuxHyst.Text = ConvToStr(Buffer.RealTime(45), Buffer.RealTime(46))
        ' The same refresh for the aux values and the modes, which are also sent whole.
        ecuComms.auxVals.triggerValue = UInt16.Parse(lblAuxTriggerPoint.Text)
        ecuComms.auxVals.hyst = UInt16.Parse(lblAuxHyst.Text)
        ecuComms.auxVals.trigger = Asc(Buffer.RealTime(19))
        ecuComms.modes.loadMode = RunningLoadMode
        ' Byte 58 is the same byte the trigger-button highlighting above reads, so setAndBurnModes
        ' sends back the trigger mode the controller reported.
        ecuComms.modes.triggerMode = Asc(Buffer.RealTime(58))

        ' Trigger colour change.
        Select Case Asc(Buffer.RealTime(19))
            Case 0
                btnTMRPM.ForeColor = Color.Green
                btnTMCLT.ForeColor = Color.Black
                btnTMIAT.ForeColor = Color.Black
                btnTMLOAD.ForeColor = Color.Black

            Case 49
                btnTMRPM.ForeColor = Color.Black
                btnTMCLT.ForeColor = Color.Black
                btnTMIAT.ForeColor = Color.Black
                btnTMLOAD.ForeColor = Color.Green

            Case 50
                btnTMRPM.ForeColor = Color.Black
                btnTMCLT.ForeColor = Color.Green
                btnTMIAT.ForeColor = Color.Black
                btnTMLOAD.ForeColor = Color.Black

            Case 51
                btnTMRPM.ForeColor = Color.Black
                btnTMCLT.ForeColor = Color.Black
                btnTMIAT.ForeColor = Color.Green
                btnTMLOAD.ForeColor = Color.Black

        End Select


        lblBaseOffsetAngle.Text = ConvToStr(Buffer.RealTime(7))
        lblLSC.Text = ConvToStr(Buffer.RealTime(4))

        ' Moves the grid cursor to the nearest bin before the gauges are drawn; Follow_ECU does
        ' nothing unless chkFollow is ticked.
        Follow_ECU()

        RPMGauge.SetValue(Val(lblEngineRPM.Text))
        RPMGauge.SetLine2(lblEngineRPM.Text & " RPM")
        AdvanceGauge.SetValue(Val(lblEngineAdvance.Text))
        AdvanceGauge.SetLine2(lblEngineAdvance.Text)
        ' The gauges draw straight onto the shared bitmap, so picDash.Refresh is needed for the
        ' change to appear on screen.
        RPMGauge.Draw(75, 80, 0.75)
        ' When byte 28 holds 2 (2D mode), the load gauge is skipped, so its last drawing stays on
        ' the bitmap.
        If Asc(Buffer.RealTime(28)) <> 2 Then LoadGauge.Draw(75, 230, 0.75)
        AdvanceGauge.Draw(75, 380, 0.75)
        picDash.Refresh()


    End Sub
    ''' <summary>
    ''' Creates the shared bitmap and one Graphics object on it. It then builds the three gauges on
    ''' that Graphics object and draws them once, at the same positions and scale Update_Dash uses.
    ''' </summary>
    Private Sub Prep_DashBoard()

        'create a bitmap object to draw the gauges to
        bm = New Bitmap(1000, 1000)
        'create a graphics object to draw to so we can keep our graphics source code consistent between designer and runtime use
        Dim g As Graphics = Graphics.FromImage(bm)
        'set the gauge image to the bitmap that the gauge will draw to (assigning a bitmap to image is free for image however the image
        'property value = is a copy process so having the gauge draw to the bitmap directly and not the images bitmap saves a copy
        'Image operation for each redraw. Remember to refresh the Image control if you never update it directly.
        picDash.Image = bm

        'create a new gauge object, tell the gauge what graphics object it will be drawing to, specify the range of values the gauge 
        'will cover and the tic mark interval
        'create the RPM gauge

        RPMGauge = New Gauge(100, 0, 8, 1, 5, 8, Color.White, "Engine Speed", "RPM", "x1000", g)
        LoadGauge = New Gauge(100, 0, 300, 20, 90, 100, Color.White, "Load", "Load", "-", g)
        AdvanceGauge = New Gauge(55, 0, 50, 10, 40, 50, Color.White, "Advance", "Degrees", "", g)
        'create a load gauge
        'create ignition advance gauge

        'set the values using .SetValue sub and specify range over which using SetValueScale sub we can achieve values beyond scale
        'scale is the number of number per value interval on gauge; scale 10 with value of 23 = 230 or 23 plus zero which equals 
        'how many zeros to add in value.

        RPMGauge.SetValueScale(1000)
        LoadGauge.SetValueScale(1)
        'load gage no scale required

        'draw the actual gauges. Draw function is used so that the caller specifys the actual location of the gauge. this is so items
        'such as labels can be placed cenetered using the same size in width.

        RPMGauge.Draw(75, 80, 0.75)
        LoadGauge.Draw(75, 230, 0.75)
        AdvanceGauge.Draw(75, 380, 0.75)

    End Sub
    ''' <summary>
    ''' Picks, on each axis, the bin nearest the live value: an exact match wins, values below the
    ''' first bin or above the last are clamped, and a value midway between two bins goes to the
    ''' upper one. It then selects that grid cell, one column to the right to skip the load-label
    ''' column.
    ''' </summary>
    Private Sub Follow_ECU()

        Dim Load_Row As Integer
        Dim RPM_Column As Integer
        Dim rpm As UInteger
        Dim loadValue As UInteger

        If chkFollow.Checked = False Then Exit Sub
        rpm = Val(lblEngineRPM.Text)
        loadValue = Val(lblEngineLoad.Text)

        ' Find Load Bin
        For Load_Index = 0 To 15
            If loadValue = ecuComms.ControllersMap.LoadArray(Load_Index) Then '1000 = 1000 works
                Load_Row = Load_Index
                Exit For
            ElseIf Load_Index = 15 And loadValue >= ecuComms.ControllersMap.LoadArray(Load_Index) Then '2000 >= 1000 exit
                Load_Row = 15
                Exit For
            ElseIf Load_Index = 0 And loadValue <= ecuComms.ControllersMap.LoadArray(Load_Index) Then
                Load_Row = 0
                Exit For
            ElseIf loadValue > ecuComms.ControllersMap.LoadArray(Load_Index) And Load_Index < 15 Then
                ' This branch does not exit the loop, so the highest bin that lies below the value
                ' makes the final choice between itself and the next bin.
                Load_Row = If(loadValue - ecuComms.ControllersMap.LoadArray(Load_Index) >= ecuComms.ControllersMap.LoadArray(Load_Index + 1) - loadValue, Load_Index + 1, Load_Index)
            End If
        Next

        ' Find Speed Bin
        For RPM_Index = 0 To 15
            If rpm = ecuComms.ControllersMap.SpeedArray(RPM_Index) Then '0 = 0 works
                RPM_Column = RPM_Index
                Exit For

            ElseIf RPM_Index = 15 And rpm >= ecuComms.ControllersMap.SpeedArray(RPM_Index) Then
                RPM_Column = 15
                Exit For

            ElseIf RPM_Index = 0 And rpm <= ecuComms.ControllersMap.SpeedArray(RPM_Index) Then
                RPM_Column = 0
                Exit For

            ElseIf rpm > ecuComms.ControllersMap.SpeedArray(RPM_Index) And RPM_Index < 15 Then
                RPM_Column = If(rpm - ecuComms.ControllersMap.SpeedArray(RPM_Index) >= ecuComms.ControllersMap.SpeedArray(RPM_Index + 1) - rpm, RPM_Index + 1, RPM_Index)
            End If
        Next

        ' Grid column 0 holds the load labels, so speed bin n is shown in grid column n + 1.
        DGVMap.CurrentCell = DGVMap(RPM_Column + 1, Load_Row)

    End Sub
    ''' <summary>
    ''' Combines two bytes, low byte first, into one number and returns it through Str, which puts a
    ''' leading space before values that are not negative.
    ''' </summary>
    Private Shared Function ConvToStr(Byte1 As String, Byte2 As String) As String
        Return Str(Asc(Byte1) + (256 * Asc(Byte2)))
    End Function
    Private Shared Function ConvToStr(Byte1 As String) As String
        Return Str(Asc(Byte1))
    End Function
    ''' <summary>
    ''' Splits a number into its low byte: for 3000, Hi gives Int(11.71) = 11 and Lo gives 3000 −
    ''' 2816 = 184. These are the inverse of the two-argument ConvToStr.
    ''' </summary>
    Private Shared Function Lo(Num As Integer)
        Dim HighPart As Integer
        HighPart = Int(Num / 256)
        Return (Num - (256 * HighPart))
    End Function
    Private Shared Function Hi(Num As Integer)
        Return Int(Num / 256)
    End Function
    ''' <summary>
    ''' Returns 1 when the advances at indices 0, 10 and 100 add up to TestMap.CheckSum, after first
    ''' showing that value in a message box. Otherwise it returns 0.
    ''' </summary>
    Private Function CheckSum(TestMap As Map)
        If (TestMap.AdvArray(0) + TestMap.AdvArray(10) + TestMap.AdvArray(100)) = TestMap.CheckSum Then
            MsgBox(Str(TestMap.CheckSum))
            Return (1)
        Else
            Return (0)
        End If

    End Function
    ''' <summary>
    ''' Rebuilds DGVMap from a Map: one label column plus 16 columns headed by the speed bins, and
    ''' one row per load bin filled from the flat AdvArray. It then colours the cells and rebuilds
    ''' the 3D graph for the same map.
    ''' </summary>
    Private Sub Visualise_Map(MapToShow As Map)
        Dim Load_Byte As String
        'Declare 17 table columns
        Dim Column0 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column5 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column6 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column7 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column8 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column9 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column10 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column11 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column12 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column13 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column14 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column15 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column16 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()

        'declare the temp array that simply represents rowxcolumn rather than the consecutive byte array used in controller

        Dim Temp_Array(16, 16) As UInteger
        Dim I As Integer
        Dim J As Integer

        'Configure Columns for upper row

        With Column0
            .HeaderText = "TPS"
            .Name = "sp0"
            .Width = 40
            .ReadOnly = True
            .DefaultCellStyle.BackColor = Color.LightGray
        End With
        'RPM SPeeds from the loaded set of map parameters.
        With Column1
            ' Speed-bin headers come from Str and therefore start with a space.
            .HeaderText = Str(MapToShow.SpeedArray(0))
            .Name = "sp1"
            .Width = 40

        End With
        With Column2
            .HeaderText = Str(MapToShow.SpeedArray(1))
            .Name = "sp2"
            .Width = 40

        End With
        With Column3
            .HeaderText = Str(MapToShow.SpeedArray(2))
            .Name = "sp3"
            .Width = 40

        End With
        With Column4
            .HeaderText = Str(MapToShow.SpeedArray(3))
            .Name = "sp4"
            .Width = 40

        End With
        With Column5
            .HeaderText = Str(MapToShow.SpeedArray(4))
            .Name = "sp5"
            .Width = 40

        End With
        With Column6
            .HeaderText = Str(MapToShow.SpeedArray(5))
            .Name = "sp6"
            .Width = 40

        End With
        With Column7
            .HeaderText = Str(MapToShow.SpeedArray(6))
            .Name = "sp7"
            .Width = 40

        End With
        With Column8
            .HeaderText = Str(MapToShow.SpeedArray(7))
            .Name = "sp8"
            .Width = 40

        End With
        With Column9
            .HeaderText = Str(MapToShow.SpeedArray(8))
            .Name = "sp9"
            .Width = 40

        End With
        With Column10
            .HeaderText = Str(MapToShow.SpeedArray(9))
            .Name = "sp10"
            .Width = 40

        End With
        With Column11
            .HeaderText = Str(MapToShow.SpeedArray(10))
            .Name = "sp11"
            .Width = 40

        End With
        With Column12
            .HeaderText = Str(MapToShow.SpeedArray(11))
            .Name = "sp12"
            .Width = 40

        End With
        With Column13
            .HeaderText = Str(MapToShow.SpeedArray(12))
            .Name = "sp13"
            .Width = 40

        End With
        With Column14
            .HeaderText = Str(MapToShow.SpeedArray(13))
            .Name = "sp14"
            .Width = 40

        End With
        With Column15
            .HeaderText = Str(MapToShow.SpeedArray(14))
            .Name = "sp15"
            .Width = 40

        End With
        With Column16
            .HeaderText = Str(MapToShow.SpeedArray(15))
            .Name = "sp16"
            .Width = 40

        End With
        'First clear the original table
        DGVMap.Rows.Clear()
        DGVMap.Columns.Clear()

        'Now add in the redefined columns

        DGVMap.Columns.Add(Column0) 'Should be load cell label.
        DGVMap.Columns.Add(Column1) ' 16 x Speed cell labels
        DGVMap.Columns.Add(Column2)
        DGVMap.Columns.Add(Column3)
        DGVMap.Columns.Add(Column4)
        DGVMap.Columns.Add(Column5)
        DGVMap.Columns.Add(Column6)
        DGVMap.Columns.Add(Column7)
        DGVMap.Columns.Add(Column8)
        DGVMap.Columns.Add(Column9)
        DGVMap.Columns.Add(Column10)
        DGVMap.Columns.Add(Column11)
        DGVMap.Columns.Add(Column12)
        DGVMap.Columns.Add(Column13)
        DGVMap.Columns.Add(Column14)
        DGVMap.Columns.Add(Column15)
        DGVMap.Columns.Add(Column16)


        'arrange the single array to a rectangular array of 16 by 16

        For I = 1 To 16 ' Column is sort of datagrid but its really rowXcolumn
            For J = 0 To 15 ' row is advance by load in our tune. Really Columns x rows
                ' AdvArray is stored by load row, 16 entries per load bin: I = 1, J = 2 reads
                ' index 32, and I = 16, J = 15 reads index 255. DGVMap_KeyUp reverses this with
                ' ColumnIndex + 16 × RowIndex − 1.
                Temp_Array(I, J) = MapToShow.AdvArray(((J * 16) + I) - 1)
            Next
        Next

        'Now we need to capture the load and the associated advances for that load
        'the load should be on the left hand side (first column of each row).
        For J = 0 To 15
            Load_Byte = Str(MapToShow.LoadArray(J)) '(Get Load Cell Values)
            ' Row J starts with load bin J as text, followed by its 16 advances in speed-bin
            ' order.
            DGVMap.Rows.Insert(J, Load_Byte, Temp_Array(1, J), Temp_Array(2, J), Temp_Array(3, J), Temp_Array(4, J), Temp_Array(5, J), Temp_Array(6, J), Temp_Array(7, J), Temp_Array(8, J), Temp_Array(9, J), Temp_Array(10, J), Temp_Array(11, J), Temp_Array(12, J), Temp_Array(13, J), Temp_Array(14, J), Temp_Array(15, J), Temp_Array(16, J))
        Next
        ' Sorting is turned off so the grid rows stay in LoadArray order, which Follow_ECU and the
        ' index arithmetic in DGVMap_KeyUp both depend on.
        For Each col As DataGridViewColumn In DGVMap.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next


        Colour_Map_Display()
        Draw3DMap(MapToShow)


    End Sub
    ''' <summary>
    ''' Colours each advance cell from its value v: background (255 − 4v, 127, v) and text (255 −
    ''' 4v, 255 − v, 255 − v). For example, v = 10 gives a background of (215, 127, 10). Column 0,
    ''' the load labels, is left alone.
    ''' </summary>
    Private Sub Colour_Map_Display()
        For I = 1 To 16
            For J = 0 To 15

                ' A value above 63 makes the red channel negative, so FromArgb throws. The empty
                ' Catch then leaves that cell's colours as they were, and the same happens for a
                ' value that cannot be treated as a number.
                Try
                    DGVMap.Item(I, J).Style.BackColor = Color.FromArgb(255 - (DGVMap.Item(I, J).Value * 4), 127, DGVMap.Item(I, J).Value * 1)
                    DGVMap.Item(I, J).Style.ForeColor = Color.FromArgb(255 - (DGVMap.Item(I, J).Value * 4), 255 - (DGVMap.Item(I, J).Value * 1), 255 - (DGVMap.Item(I, J).Value * 1))
                Catch
                End Try

            Next
        Next
    End Sub
    ''' <summary>
    ''' Replaces all three arrays of TargetMap with fixed sample data: a block of advances, 16 speed
    ''' bins from 800 to 7500 and 16 load bins from 0 to 100.
    ''' </summary>
    Private Sub FillSampleMapData(TargetMap As Map)
        TargetMap.AdvArray = New Integer() {10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, _
                                        42, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, _
                                        12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, _
                                        12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, 12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40, 10, _
                                        12, 16, 21, 22, 25, 28, 30, 33, 35, 35, 36, 37, 38, 39, 40}
        TargetMap.SpeedArray = New Integer() {800, 1000, 1300, 1700, 2000, 2500, 3000, 3500, 4000, 4500, 5000, 5500, 6000, 6500, 7000, 7500}
        TargetMap.LoadArray = New Integer() {0, 5, 10, 15, 20, 25, 30, 35, 45, 50, 55, 60, 70, 80, 90, 100}
    End Sub
    ''' <summary>
    ''' A double-click on the load-label column edits one load bin on the controller.
    ''' </summary>
    Private Sub DGVMap_CellDoubleClick(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles DGVMap.CellDoubleClick
        Dim NewVal As String

        ' When more than one cell is selected, the double-click is ignored.
        If DGVMap.SelectedCells.Count > 1 Then Exit Sub

        If DGVMap.SelectedCells(0).ColumnIndex = 0 Then
            NewVal = InputBox("Please enter a new Load value (0-255).", "Load Cell Modify", DGVMap.SelectedCells(0).Value)
            ' Only numbers strictly between 0 and 255 pass, that is 1 to 254; anything else shows
            ' an error.
            If IsNumeric(NewVal) And Val(NewVal) < 255 And Val(NewVal) > 0 Then
                ecuComms.writeLoadCell(DGVMap.SelectedCells(0).RowIndex(), UInt16.Parse(NewVal))
                ' Reading the whole map again raises ControllersMapRead, which rebuilds the grid
                ' from the controller's copy of the map.
                ecuComms.getFullMap()
                Colour_Map_Display()
            Else
                MsgBox("Incorrect Entry.", MsgBoxStyle.Critical)
            End If

        End If


    End Sub
    ''' <summary>
    ''' Q lowers and W raises every selected advance by one, and Backspace asks for a value to put
    ''' in all of them. Each result is clamped and copied into ecuComms.ControllersMap. The change
    ''' is then sent to the controller, the colours are refreshed and the burn button is marked.
    ''' </summary>
    Private Sub DGVMap_KeyUp(ByVal sender As System.Object, _
       ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGVMap.KeyUp
        Dim Cell_Index As Integer
        Dim ArrayPos As Integer

        ' Map edits are accepted only while the status label reads "Live Mode", which
        ' ConnectionStatusChangedDelegate sets.
        If lblConnectionStatus.Text <> "Live Mode" Then e.Handled = True : Exit Sub

        If ecuComms.IsConnected = False Then Exit Sub


        ' Load labels are edited through double-click, never through these keys.
        If DGVMap.SelectedCells(0).ColumnIndex = 0 Then Exit Sub


        If e.KeyCode = Keys.Q Then '  Advance down
            For Cell_Index = 0 To DGVMap.SelectedCells.Count - 1
                ' Lowers each selected cell by one with a floor of 0, then writes it to the
                ' matching AdvArray entry. Column 1, row 2 maps to 1 + 32 − 1 = 32.
                DGVMap.SelectedCells(Cell_Index).Value = DGVMap.SelectedCells(Cell_Index).Value - 1
                If DGVMap.SelectedCells(Cell_Index).Value = -1 Then DGVMap.SelectedCells(Cell_Index).Value = 0
                ArrayPos = DGVMap.SelectedCells(Cell_Index).ColumnIndex + (16 * DGVMap.SelectedCells(Cell_Index).RowIndex) - 1
                ecuComms.ControllersMap.AdvArray(ArrayPos) = Integer.Parse(DGVMap.SelectedCells(Cell_Index).Value)

            Next

        End If
        If e.KeyCode = Keys.W Then 'Advance increment
            For Cell_Index = 0 To DGVMap.SelectedCells.Count - 1
                DGVMap.SelectedCells(Cell_Index).Value = DGVMap.SelectedCells(Cell_Index).Value + 1
                ' Raises each selected cell by one with a ceiling of 55.
                If DGVMap.SelectedCells(Cell_Index).Value = 56 Then DGVMap.SelectedCells(Cell_Index).Value = 55
                ArrayPos = DGVMap.SelectedCells(Cell_Index).ColumnIndex + (16 * DGVMap.SelectedCells(Cell_Index).RowIndex) - 1
                ecuComms.ControllersMap.AdvArray(ArrayPos) = Integer.Parse(DGVMap.SelectedCells(Cell_Index).Value)

            Next
        End If
        If e.KeyCode = Keys.Back Then
            ' Cancel gives an empty string; that, or any text that is not a number, changes nothing.
            Dim Entered_Value As String = InputBox("Enter New Val:")
            If Not IsNumeric(Entered_Value) Then Exit Sub
            Dim NewVal As Integer = Entered_Value
            For Cell_Index = 0 To DGVMap.SelectedCells.Count - 1
                DGVMap.SelectedCells(Cell_Index).Value = NewVal
                ' Typed values above 55 are cut to 55.
                If DGVMap.SelectedCells(Cell_Index).Value >= 56 Then DGVMap.SelectedCells(Cell_Index).Value = 55
                ArrayPos = DGVMap.SelectedCells(Cell_Index).ColumnIndex + (16 * DGVMap.SelectedCells(Cell_Index).RowIndex) - 1
                ecuComms.ControllersMap.AdvArray(ArrayPos) = Integer.Parse(DGVMap.SelectedCells(Cell_Index).Value)

            Next
        End If

        ' With several cells selected, the whole 256-byte map is sent in one write; with one cell,
        ' only that cell is sent. Any key that passes the checks above reaches this point,
        ' including a key that changed no cell.
        If DGVMap.SelectedCells.Count > 1 Then

            Dim bMap(0 To 255) As Byte

            'Assemble current map in a byte array for sending to 
            For I = 0 To 255
                ' Each advance must fit in a Byte (0–255), or this conversion throws.
                bMap(I) = ecuComms.ControllersMap.AdvArray(I)
            Next

            ecuComms.writeMapFullData(bMap, bMap.Count)

        Else

            For Cell_Index = 0 To DGVMap.SelectedCells.Count - 1
                ArrayPos = DGVMap.SelectedCells(Cell_Index).ColumnIndex + (16 * DGVMap.SelectedCells(Cell_Index).RowIndex) - 1
                ecuComms.writeMapCell(ArrayPos, DGVMap.SelectedCells(Cell_Index).Value)
            Next
        End If


        Colour_Map_Display()
        ' A red, enabled burn button marks changes that have been sent but not yet burned;
        ' btnBurnMap_Click clears the mark.
        btnBurnMap.ForeColor = Color.Red
        btnBurnMap.Enabled = True
        If Not (graph Is Nothing) Then graph.Draw(wireframe)

    End Sub

    Private Sub btnBurnMap_Click(sender As System.Object, e As System.EventArgs) Handles btnBurnMap.Click

        If ecuComms.IsConnected = False Then
            Exit Sub
        End If
        ' When not connected, the click does nothing and the pending-burn mark stays.
        ecuComms.burnMap()
        btnBurnMap.ForeColor = Color.Black
        btnBurnMap.Enabled = False

    End Sub

    Private Sub btnReadMap_Click(sender As System.Object, e As System.EventArgs) Handles btnReadMap.Click
        ecuComms.getFullMap()
    End Sub

    Private Sub lblHardCut_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblHardCut.DoubleClick
        ' The hard cut, soft cut and launch RPM each accept 3000 to 12000.
        Change_Setting(Val(lblHardCut.Text), 3000, 12000, "K")
    End Sub

    Private Sub lblSoftCut_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblSoftCut.DoubleClick
        Change_Setting(Val(lblSoftCut.Text), 3000, 12000, "L")
    End Sub

    Private Sub lblLaunchRPM_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblLaunchRPM.DoubleClick
        Change_Setting(Val(lblLaunchRPM.Text), 3000, 12000, "O")
    End Sub

    Private Sub btnChangeLoadMode_Click(sender As System.Object, e As System.EventArgs) Handles btnChangeLoadMode.Click
        Dim lm As Integer

        ' The combo order differs from the controller codes: index 0 is 2, 1 is 0, 2 is 3, 3 is 4
        ' and 4 is 5. With nothing selected (−1), lm stays 0, which is TPS mode.
        If cmbLoadMode.SelectedIndex = 0 Then lm = 2    ' 2D Mode
        If cmbLoadMode.SelectedIndex = 1 Then lm = 0    ' TPS mode
        If cmbLoadMode.SelectedIndex = 2 Then lm = 3    ' Internal 21psi MAP
        If cmbLoadMode.SelectedIndex = 3 Then lm = 4    ' Ext 300kpa 3-bar MAP
        If cmbLoadMode.SelectedIndex = 4 Then lm = 5    ' Generic MAP

        ecuComms.modes.loadMode = lm
        ' The whole modes group is sent, so the trigger mode in it is the one Update_Dash last
        ' copied from the live frame.
        ecuComms.setAndBurnModes()

    End Sub

    Private Sub cmbLoadMode_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLoadMode.SelectedIndexChanged
        ' Red marks a load mode that has been chosen but not yet applied.
        cmbLoadMode.ForeColor = Color.Red
    End Sub
    Private Sub btnTM3614_Click(sender As System.Object, e As System.EventArgs) Handles btnTM3614.Click

        ' Code 0; Update_Dash highlights this button once byte 58 of a live frame reads 0.
        ecuComms.modes.triggerMode = 0
        ecuComms.setAndBurnModes()

    End Sub

    Private Sub btnTM602_Click(sender As System.Object, e As System.EventArgs) Handles btnTM602.Click
        ecuComms.modes.triggerMode = 1
        ecuComms.setAndBurnModes()

    End Sub

    Private Sub btnTM3616_Click(sender As System.Object, e As System.EventArgs) Handles btnTM3616.Click
        ecuComms.modes.triggerMode = 3
        ecuComms.setAndBurnModes()

    End Sub

    Private Sub lblShiftLightRPM_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblShiftLightRPM.DoubleClick

        ' The shift light accepts 0 to 12000 RPM.
        Change_Setting(Val(lblShiftLightRPM.Text), 0, 12000, "V")

    End Sub


    Private Sub lblAuxHyst_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblAuxHyst.DoubleClick
        ' Aux hysteresis accepts 0 to 10000.
        Change_Setting(Val(lblAuxHyst.Text), 0, 10000, "z")

    End Sub

    Private Sub lblAuxTriggerPoint_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblAuxTriggerPoint.DoubleClick
        ' The aux trigger point accepts 0 to 12000.
        Change_Setting(Val(lblAuxTriggerPoint.Text), 0, 12000, "s")

    End Sub

    ''' <summary>
    ''' Fills Construct_Map from an INI map file. It reads the name and load mode, joins MAP1 to
    ''' MAP4 into one comma list of advances, and splits that list and the bin lists into AdvArray,
    ''' LoadArray and SpeedArray by index. It writes into the arrays Construct_Map already has, so
    ''' they must be large enough.
    ''' </summary>
    Private Sub Import_Map(strFile As String, Construct_Map As Map)
        Dim IsRead As String  'All file contents are held as strings initially for retrieval
        Dim Length_IsRead As Integer

        Dim Load_Bin_String As String
        Dim Controller_Map_String As String
        Dim Controller_Speed_String As String
        Dim Return_String As String


        Load_Bin_String = ""
        Controller_Map_String = ""
        Controller_Speed_String = ""

        Construct_Map.Name = ReadINI(strFile, "MAPDETAILS", "MAPName", "")

        IsRead = ReadINI(strFile, "ENGINECONFIG", "Load_Mode", "")
        Construct_Map.Load_Mode = Val(IsRead)
        IsRead = ReadINI(strFile, "ENGINECONFIG", "Hard_Cut", "")
        IsRead = ReadINI(strFile, "ENGINECONFIG", "Soft_Cut", "")
        IsRead = ReadINI(strFile, "ENGINECONFIG", "Soft_Retard", "")
        IsRead = ReadINI(strFile, "ENGINECONFIG", "Shift_Light", "")

        ' Joining the four keys in order gives all 256 advances, because Save_Map_To_File writes
        ' 64 to each key and ends every value with a comma.
        Return_String = ReadINI(strFile, "MAP", "MAP1", "")
        Controller_Map_String += Return_String

        Return_String = ReadINI(strFile, "MAP", "MAP2", "")
        Controller_Map_String += Return_String

        Return_String = ReadINI(strFile, "MAP", "MAP3", "")
        Controller_Map_String += Return_String

        Return_String = ReadINI(strFile, "MAP", "MAP4", "")
        Controller_Map_String += Return_String
        ' The above code is then converted to an array to return to the OBVERIAComms object for burning etc
        Return_String = ReadINI(strFile, "MAP", "LOADBINS", "")
        Load_Bin_String = Return_String

        Return_String = ReadINI(strFile, "MAP", "SPEEDBINS", "")
        Controller_Speed_String = Return_String

        'Now we have the long strings containing the map values and bins separated by commas
        'strip them into their component bytes on another array

        Dim Temp_Line = Controller_Map_String
        Dim Temp_Value As String
        Dim J As Integer

        Temp_Value = ""
        J = 0 ' Controller_Map_String_Array index.

        Length_IsRead = Len(Temp_Line)
        ' A value is stored only when a comma follows it: " 10, 12," stores 10 and 12, with Val
        ' skipping the space Str added. A missing key reads as an empty string and stores nothing,
        ' so the array keeps its earlier contents.
        For I = 1 To Length_IsRead
            If Mid(Temp_Line, I, 1) <> "," Then

                Temp_Value &= Mid(Temp_Line, I, 1)

            Else


                Construct_Map.AdvArray(J) = Val(Temp_Value)

                J += 1
                Temp_Value = ""



            End If
        Next
        Temp_Line = Load_Bin_String
        J = 0 ' Load_Bin_String index array.
        Temp_Value = ""

        Length_IsRead = Len(Temp_Line)
        For I = 1 To Length_IsRead
            If Mid(Temp_Line, I, 1) <> "," Then
                Temp_Value &= Mid(Temp_Line, I, 1)

            Else

                Construct_Map.LoadArray(J) = Val(Temp_Value)

                J += 1
                Temp_Value = ""
            End If
        Next

        Temp_Line = Controller_Speed_String
        J = 0 ' Speed_Bin_String array index.
        Temp_Value = ""

        Length_IsRead = Len(Temp_Line)
        For I = 1 To Length_IsRead
            If Mid(Temp_Line, I, 1) <> "," Then
                Temp_Value &= Mid(Temp_Line, I, 1)

            Else

                Construct_Map.SpeedArray(J) = Val(Temp_Value)

                J += 1
                Temp_Value = ""
            End If

        Next

    End Sub

    ''' <summary>
    ''' Loads a map file into SystemsMap and shows it. It then asks whether to write it to the
    ''' controller; if not, the grid shows the file while the controller keeps its own map.
    ''' </summary>
    Private Sub OpenMapToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpenMapToolStripMenuItem.Click
        Dim Answer
        Dim OpenString As String = String.Empty
        If OFD1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            OpenString = OFD1.FileName
        End If
        ' A cancelled dialog leaves OpenString empty, so nothing is imported.
        If Not String.IsNullOrEmpty(OpenString) Then
            Import_Map(OpenString, SystemsMap)
            Visualise_Map(SystemsMap)
            Answer = MsgBox("Would you like to also send this map the OBVERIA Pro?", MsgBoxStyle.YesNo, "Map Opening")
            If Answer = MsgBoxResult.Yes Then
                Write_Map_To_Controller(SystemsMap)
            Else : MsgBox("Map View Mode: MAP SHOWN IS NOT LOADED INTO CONTROLLER." & vbCrLf & "Press 'Read Map' to reload controllers map.", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    Private Sub SaveMapToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SaveMapToolStripMenuItem.Click
        Save_Map_To_File(ecuComms.ControllersMap)
    End Sub
    ''' <summary>
    ''' Writes Map_To_Save to an INI file chosen by the user: advances in four keys of 64, load and
    ''' speed bins as comma lists, and the limits and load mode in ENGINECONFIG. Cancelling the
    ''' dialog writes nothing.
    ''' </summary>
    Private Sub Save_Map_To_File(Map_To_Save As Map)
        Dim File As String
        If (SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            File = SaveFileDialog1.FileName
        Else
            Exit Sub
        End If

        Dim Map_Part1 As String = ""
        Dim Map_Part2 As String = ""
        Dim Map_Part3 As String = ""
        Dim Map_Part4 As String = ""
        Dim Map_Load_Bin As String = ""
        Dim Map_Speed_Bin As String = ""
        'Prepare Strings for saving.

        For I = 1 To 64
            Map_Part1 += (Str(Map_To_Save.AdvArray(I - 1))) & ","
        Next
        For I = 65 To 128
            Map_Part2 += (Str(Map_To_Save.AdvArray(I - 1))) & ","
        Next
        For I = 129 To 192
            Map_Part3 += (Str(Map_To_Save.AdvArray(I - 1))) & ","
        Next
        For I = 193 To 256
            Map_Part4 += (Str(Map_To_Save.AdvArray(I - 1))) & ","
        Next
        For I = 0 To 15
            Map_Load_Bin += (Str(Map_To_Save.LoadArray(I))) & ","
        Next
        For I = 0 To 15
            Map_Speed_Bin += (Str(Map_To_Save.SpeedArray(I))) & ","
        Next


        'Save Map and Bins.

        WriteIni(File, "MAP", "MAP1", Map_Part1)
        WriteIni(File, "MAP", "MAP2", Map_Part2)
        WriteIni(File, "MAP", "MAP3", Map_Part3)
        WriteIni(File, "MAP", "MAP4", Map_Part4)
        WriteIni(File, "MAP", "LOADBINS", Map_Load_Bin)
        WriteIni(File, "MAP", "SPEEDBINS", Map_Speed_Bin)

        ' The limits and load mode come from the dashboard labels and RunningLoadMode, that is
        ' from the last live frame, not from Map_To_Save.
        WriteIni(File, "ENGINECONFIG", "Hard_Cut", lblHardCut.Text)
        WriteIni(File, "ENGINECONFIG", "Soft_Cut", lblSoftCut.Text)
        WriteIni(File, "ENGINECONFIG", "Load_Mode", RunningLoadMode)
        WriteIni(File, "ENGINECONFIG", "Shift_Light", lblShiftLightRPM.Text)

    End Sub
    ''' <summary>
    ''' Sends a map to the controller: 16 load bins, then 16 speed bins one cell at a time, then all
    ''' 256 advances in one write. The progress bar counts one step for each bin cell.
    ''' </summary>
    Private Sub Write_Map_To_Controller(Map_To_Write As Map)


        pbcomms.Value = 0
        pbcomms.Visible = True
        For I = 0 To 15
            ecuComms.writeLoadCell(I, UInt16.Parse(Map_To_Write.LoadArray(I)))
            pbcomms.Value += 1
        Next

        For I = 0 To 15
            ecuComms.writeRPMCell(I, Map_To_Write.SpeedArray(I))
            pbcomms.Value += 1
        Next


        Dim bMap(0 To 255) As Byte

        'Assemble current map in a byte array for sending to 
        For I = 0 To 255
            ' Each advance must fit in a Byte (0–255), or this conversion throws.
            bMap(I) = Map_To_Write.AdvArray(I)
        Next

        ecuComms.writeMapFullData(bMap, bMap.Count)

        ' Blocks the UI thread for one second, then redraws the grid from ecuComms.ControllersMap
        ' rather than from Map_To_Write.
        System.Threading.Thread.Sleep(1000)


        Visualise_Map(ecuComms.ControllersMap)
        Beep()
        pbcomms.Value = 300
        pbcomms.Visible = False

    End Sub
    ''' <summary>
    ''' Returns the text stored under Key in Section, or an empty string when the call copies
    ''' nothing. With sDefault "" a missing key also gives an empty string.
    ''' </summary>
    Private Function ReadINI(ByVal INIFile As String, ByVal Section As String, _
    ByVal Key As String, ByVal sDefault As String) As String

        Dim lpApplicationName As String
        Dim lpKeyName As String
        Dim lpDefault As String
        Dim lpReturnedString As System.Text.StringBuilder
        Dim nSize As Integer
        Dim lpFileName As String
        Dim nLength As Integer

        lpApplicationName = Section
        lpKeyName = Key
        lpDefault = sDefault
        ' GetPrivateProfileString copies at most nSize − 1 characters plus a terminating null, so
        ' the buffer holds a whole line. Each MAP key holds 64 values of up to five characters.
        lpReturnedString = New System.Text.StringBuilder(1024)
        nSize = lpReturnedString.Capacity
        lpFileName = INIFile

        nLength = GetPrivateProfileString(lpApplicationName, lpKeyName, _
        lpDefault, lpReturnedString, nSize, lpFileName)

        If nLength > 0 Then
            ' nLength is the number of characters copied, not counting the terminating null, so
            ' only those characters are returned.
            ReadINI = lpReturnedString.ToString().Substring(0, nLength)
        Else
            ReadINI = String.Empty
        End If

    End Function
    ''' <summary>
    ''' Passes the arguments straight to WritePrivateProfileString; its return value is not checked.
    ''' </summary>
    Public Sub WriteIni _
                    (ByVal Filename As String, _
                     ByVal Section As String, _
                     ByVal Key As String, _
                     ByVal Value As String)

        WritePrivateProfileString(Section, Key, Value, Filename)

    End Sub
    ''' <summary>
    ''' Copies the map into arrays of 256 advances and 16 bins per axis, then replaces the graph
    ''' object with a new one drawn on picGraph.
    ''' </summary>
    Private Sub Draw3DMap(TargetMap As Map)
        Dim SpeedBins(15) As Integer
        Dim LoadBins(15) As Integer
        Dim Temp_Adv(255) As Integer
        Dim I As Integer

        For I = 0 To 255
            Temp_Adv(I) = TargetMap.AdvArray(I)
        Next

        For I = 0 To 15
            LoadBins(I) = TargetMap.LoadArray(I)
        Next

        For I = 0 To 15
            SpeedBins(I) = TargetMap.SpeedArray(I)
        Next


        ' Create a new Graph object.
        graph = New graph3D(picGraph, SpeedBins, LoadBins, Temp_Adv, "Speed", "Load", "Advance")

        ' Draw it.
        If Not (graph Is Nothing) Then
            graph.Draw(wireframe)
        End If


    End Sub
    ''' <summary>
    ''' Records which button was pressed and where, as the starting point for drag rotation.
    ''' </summary>
    Private Sub picGraph_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseDown
        pressedButton = e.Button
        previousX = e.X
        previousY = e.Y
    End Sub

    Private Sub picGraph_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseMove
        If graph Is Nothing Then Exit Sub
        If (pressedButton = MouseButtons.Left) Then
            ' During a left drag, vertical movement turns the first axis and horizontal movement
            ' the second, by a tenth of the pixel change with the sign flipped: dragging 20 px
            ' right passes −2 as the second argument.
            graph.Rotate(-(e.Y - previousY) / 10, -(e.X - previousX) / 10, 0)
            graph.Draw(wireframe)
        ElseIf (pressedButton = MouseButtons.Right) Then
            ' During a right drag, horizontal movement turns only the third axis.
            graph.Rotate(0, 0, -(e.X - previousX) / 10)
            graph.Draw(wireframe)
        End If
        ' The position is updated on every move, so each rotation uses only the distance since the
        ' previous event.
        previousX = e.X
        previousY = e.Y

    End Sub

    Private Sub picGraph_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picGraph.MouseUp
        pressedButton = MouseButtons.None
    End Sub
    Private Sub Reset_3DView()

        ' Calls graph directly, so a map must have been visualised first.
        graph.Set_viewport_angle(70, 0, 25)
        graph.Draw(wireframe)
    End Sub
    ''' <summary>
    ''' Changes the 3D cursor position for an arrow key, then passes the new position to the graph
    ''' and redraws it.
    ''' </summary>
    Private Sub Cursor_Move(Direction As System.Windows.Forms.Keys)

        'Remember that the VB array starts at ZERO and the graph uses 1-16 bin reference for consistency
        Select Case Direction
            Case Keys.Up
                ' Up and Down keep Cursor_PositionY within 0–15.
                If Cursor_PositionY = 15 Then Exit Sub
                Cursor_PositionY += 1
            Case Keys.Down
                If Cursor_PositionY = 0 Then Exit Sub
                Cursor_PositionY -= 1
            Case Keys.Left
                If Cursor_PositionX = 0 Then Exit Sub
                Cursor_PositionX += 1
            Case Keys.Right
                If Cursor_PositionX = 15 Then Exit Sub
                Cursor_PositionX -= 1

        End Select
        ' Without a graph, only the stored position changes.
        If Not (graph Is Nothing) Then
            graph.Set_Cursor(Cursor_PositionX, Cursor_PositionY)

            graph.Draw(wireframe)
        End If

    End Sub
    Private Sub HelpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripMenuItem.Click

        AboutBox1.Show()

    End Sub
    '*Again This function was added for testing and debug only*
    '* No relevance to the present 3D functionality
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        ' The base call runs first so KeyDown handlers still fire; on the 3D tab this method only
        ' writes a debug line.
        MyBase.OnKeyDown(e)
        If TabDisplay.SelectedTab Is tab3DView Then

            ' Handle the arrow and Q/W keys.
            Select Case e.KeyCode
                Case Keys.Left
                    Debug.WriteLine("Left KeyDown")
                Case Keys.Right
                    Debug.WriteLine("Right KeyDown")
                Case Keys.Up
                    Debug.WriteLine("Up KeyDown")
                Case Keys.Down
                    Debug.WriteLine("Down KeyDown")
                Case Keys.Q
                    Debug.WriteLine("Q KeyDown")

                Case Keys.W
                    Debug.WriteLine("W KeyDown")

            End Select

        End If
    End Sub
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        ' The base call runs first so KeyUp handlers still fire; on the 3D tab this method only
        ' writes a debug line.
        MyBase.OnKeyUp(e)
        If TabDisplay.SelectedTab Is tab3DView Then

            ' Handle the arrow and Q/W keys.
            Select Case e.KeyCode
                Case Keys.Left
                    Debug.WriteLine("Left KeyUp")
                Case Keys.Right
                    Debug.WriteLine("Right KeyUp")
                Case Keys.Up
                    Debug.WriteLine("Up KeyUp")
                Case Keys.Down
                    Debug.WriteLine("Down KeyUp")
                Case Keys.Q
                    Debug.WriteLine("Q KeyUp")

                Case Keys.W
                    Debug.WriteLine("W KeyUp")

            End Select

        End If
    End Sub

    Private Sub TabDisplay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabDisplay.SelectedIndexChanged
        ' Gives picGraph the keyboard focus on every tab change.
        picGraph.Focus()
    End Sub

    Private Sub btnTMCLT_Click(sender As System.Object, e As System.EventArgs) Handles btnTMCLT.Click
        ecuComms.auxVals.trigger = 50 ' 50 = ASCII Character "2" CLT Trigger
        ecuComms.setAndBurnAuxVals()
    End Sub

    Private Sub btnTMRPM_Click(sender As System.Object, e As System.EventArgs) Handles btnTMRPM.Click
        ecuComms.auxVals.trigger = 0 ' 0 = RPM trigger
        ecuComms.setAndBurnAuxVals()
    End Sub

    Private Sub btnTMLOAD_Click(sender As System.Object, e As System.EventArgs) Handles btnTMLOAD.Click
        ecuComms.auxVals.trigger = 49 ' 49 = ASCII Character "1" LOAD trigger
        ecuComms.setAndBurnAuxVals()
    End Sub

    Private Sub btn6026_Click(sender As System.Object, e As System.EventArgs) Handles btn6026.Click
        ' Code 2; Update_Dash does not highlight any button for it.
        ecuComms.modes.triggerMode = 2
        ecuComms.setAndBurnModes()
    End Sub

    Private Sub btn3618_Click(sender As System.Object, e As System.EventArgs) Handles btn3618.Click
        ' NEW VERSIONS OF FIRMWARE ONLY
        ecuComms.modes.triggerMode = 4
        ecuComms.setAndBurnModes()
    End Sub

    Private Sub btn6028_Click(sender As System.Object, e As System.EventArgs) Handles btn6028.Click
        ' Code 5; like code 2, it gets no highlight in Update_Dash.
        ecuComms.modes.triggerMode = 5
        ecuComms.setAndBurnModes()
    End Sub

    Private Sub btnTMIAT_Click(sender As System.Object, e As System.EventArgs) Handles btnTMIAT.Click
        ecuComms.auxVals.trigger = 51 ' 51 = ASCII Character "3" IAT trigger
        ecuComms.setAndBurnAuxVals()
    End Sub

    Private Sub DGVMap_CellContentClick(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles DGVMap.CellContentClick

    End Sub

    ''' <summary>
    ''' Converts a map from another format through MJImport into a new Map and shows it. It then
    ''' offers to write that map to the controller, or otherwise to save it as an INI map file.
    ''' </summary>
    Private Sub TSNODIZImport_Click(sender As System.Object, e As System.EventArgs) Handles TSNODIZImport.Click
        Dim MJFileDialog As New OpenFileDialog()
        Dim Answer As Integer
        Dim OpenString As String = String.Empty
        Dim Temp_Map As New Map

        ' Show the OpenFileDialog by calling ShowDialog method.
        ' The user interaction in the dialog result is stored in the DialogResult enumeration.
        If MJFileDialog.ShowDialog(Me) = DialogResult.OK Then
            OpenString = MJFileDialog.FileName
        End If
        ' A cancelled dialog exits before the grid is touched.
        If Not String.IsNullOrEmpty(OpenString) Then
            Dim MJ As New MJImport
            MJ.StartImport(OpenString, Temp_Map)
        Else
            Exit Sub
        End If

        Visualise_Map(Temp_Map)
        Answer = MsgBox("Would you like to also send this map the OBVERIA Pro?", MsgBoxStyle.YesNo, "Map Opening")
        If Answer = MsgBoxResult.Yes Then
            Write_Map_To_Controller(Temp_Map)
        Else
            MsgBox("Map View Mode: MAP SHOWN IS NOT LOADED INTO CONTROLLER." & vbCrLf & "Press 'Read Map' to reload controllers map.", MsgBoxStyle.Information)
            Answer = MsgBox("Would you like to Save this converted map to a OBVERIA type map file? Note limiters will be set to DEFAULT!", MsgBoxStyle.YesNo, "Map Saving")

            If Answer = MsgBoxResult.Yes Then
                ' Uses the same save as the menu entry, so the ENGINECONFIG entries come from the
                ' current dashboard labels.
                Save_Map_To_File(Temp_Map)
            Else
                MsgBox("Map View Mode: MAP SHOWN IS NOT LOADED INTO CONTROLLER NOR IS IT SAVED." & vbCrLf & "Press 'Read Map' to reload controllers map.", MsgBoxStyle.Information)
            End If
        End If


    End Sub

End Class
