<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.CommunicationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPortSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbPort = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNODIZImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.grpDash = New System.Windows.Forms.GroupBox()
        Me.lblEngineAdvance = New System.Windows.Forms.Label()
        Me.lblEngineLoad = New System.Windows.Forms.Label()
        Me.lblEngineRPM = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblConnectionStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsRXTX = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsCommsProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsCommsToGo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnBurnMap = New System.Windows.Forms.Button()
        Me.btnReadMap = New System.Windows.Forms.Button()
        Me.TabDisplay = New System.Windows.Forms.TabControl()
        Me.tab2DIgnitionMap = New System.Windows.Forms.TabPage()
        Me.DGVMap = New System.Windows.Forms.DataGridView()
        Me.tab3DView = New System.Windows.Forms.TabPage()
        Me.picGraph = New System.Windows.Forms.PictureBox()
        Me.tabLimiters = New System.Windows.Forms.TabPage()
        Me.btnTMIAT = New System.Windows.Forms.Button()
        Me.btnTMCLT = New System.Windows.Forms.Button()
        Me.btnTMLOAD = New System.Windows.Forms.Button()
        Me.btnTMRPM = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblAuxHyst = New System.Windows.Forms.Label()
        Me.lblAuxTriggerPoint = New System.Windows.Forms.Label()
        Me.lblShiftLightRPM = New System.Windows.Forms.Label()
        Me.lblLaunchRPM = New System.Windows.Forms.Label()
        Me.lblAuxHyst2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblHardCut = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblSoftCut = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tabLoadMode = New System.Windows.Forms.TabPage()
        Me.lblLoadVHider = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbLoadMode = New System.Windows.Forms.ComboBox()
        Me.lblMAPHide = New System.Windows.Forms.Label()
        Me.lblTPSHide = New System.Windows.Forms.Label()
        Me.btnChangeLoadMode = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.pbLOADMAPKPa = New System.Windows.Forms.ProgressBar()
        Me.lblLoadMAPKPa = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblTPSNotCalibrated = New System.Windows.Forms.Label()
        Me.lblTPSpc2 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblTPSpc1 = New System.Windows.Forms.Label()
        Me.pbTPSPercent = New System.Windows.Forms.ProgressBar()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pbLoadVolts = New System.Windows.Forms.ProgressBar()
        Me.lblTPSPercent = New System.Windows.Forms.Label()
        Me.lblTPSpc3 = New System.Windows.Forms.Label()
        Me.lblLoadMode = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblLoadVolts = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tabTrigger = New System.Windows.Forms.TabPage()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btn6028 = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btn3618 = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.btn6026 = New System.Windows.Forms.Button()
        Me.lblLSC = New System.Windows.Forms.Label()
        Me.lblBaseOffsetAngle = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnTM3616 = New System.Windows.Forms.Button()
        Me.btnTM602 = New System.Windows.Forms.Button()
        Me.btnTM3614 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.picDash = New System.Windows.Forms.PictureBox()
        Me.tmrRT = New System.Windows.Forms.Timer(Me.components)
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog()
        Me.pbcomms = New System.Windows.Forms.ProgressBar()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.chkFollow = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.grpDash.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TabDisplay.SuspendLayout()
        Me.tab2DIgnitionMap.SuspendLayout()
        CType(Me.DGVMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab3DView.SuspendLayout()
        CType(Me.picGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLimiters.SuspendLayout()
        Me.tabLoadMode.SuspendLayout()
        Me.tabTrigger.SuspendLayout()
        CType(Me.picDash, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommunicationsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(877, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CommunicationsToolStripMenuItem
        '
        Me.CommunicationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSConnect, Me.TSPortSelect, Me.ToolStripMenuItem3, Me.OpenMapToolStripMenuItem, Me.SaveMapToolStripMenuItem, Me.TSNODIZImport, Me.ToolStripMenuItem1, Me.ExitToolStripMenuItem})
        Me.CommunicationsToolStripMenuItem.Name = "CommunicationsToolStripMenuItem"
        Me.CommunicationsToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.CommunicationsToolStripMenuItem.Text = "&File"
        '
        'TSConnect
        '
        Me.TSConnect.Name = "TSConnect"
        Me.TSConnect.Size = New System.Drawing.Size(193, 22)
        Me.TSConnect.Text = "&Connect"
        '
        'TSPortSelect
        '
        Me.TSPortSelect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbPort})
        Me.TSPortSelect.Name = "TSPortSelect"
        Me.TSPortSelect.Size = New System.Drawing.Size(193, 22)
        Me.TSPortSelect.Text = "Port"
        '
        'cmbPort
        '
        Me.cmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(152, 23)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(190, 6)
        '
        'OpenMapToolStripMenuItem
        '
        Me.OpenMapToolStripMenuItem.Name = "OpenMapToolStripMenuItem"
        Me.OpenMapToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.OpenMapToolStripMenuItem.Text = "&Open Map"
        '
        'SaveMapToolStripMenuItem
        '
        Me.SaveMapToolStripMenuItem.Name = "SaveMapToolStripMenuItem"
        Me.SaveMapToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.SaveMapToolStripMenuItem.Text = "&Save Map"
        '
        'TSNODIZImport
        '
        Me.TSNODIZImport.Name = "TSNODIZImport"
        Me.TSNODIZImport.Size = New System.Drawing.Size(193, 22)
        Me.TSNODIZImport.Text = "Convert Megajolt Map"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(190, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.HelpToolStripMenuItem.Text = "&About"
        '
        'grpDash
        '
        Me.grpDash.Controls.Add(Me.lblEngineAdvance)
        Me.grpDash.Controls.Add(Me.lblEngineLoad)
        Me.grpDash.Controls.Add(Me.lblEngineRPM)
        Me.grpDash.Controls.Add(Me.Label3)
        Me.grpDash.Controls.Add(Me.Label2)
        Me.grpDash.Controls.Add(Me.Label1)
        Me.grpDash.Location = New System.Drawing.Point(729, 373)
        Me.grpDash.Name = "grpDash"
        Me.grpDash.Size = New System.Drawing.Size(136, 106)
        Me.grpDash.TabIndex = 2
        Me.grpDash.TabStop = False
        Me.grpDash.Visible = False
        '
        'lblEngineAdvance
        '
        Me.lblEngineAdvance.AutoSize = True
        Me.lblEngineAdvance.Location = New System.Drawing.Point(85, 78)
        Me.lblEngineAdvance.Name = "lblEngineAdvance"
        Me.lblEngineAdvance.Size = New System.Drawing.Size(13, 13)
        Me.lblEngineAdvance.TabIndex = 5
        Me.lblEngineAdvance.Text = "--"
        '
        'lblEngineLoad
        '
        Me.lblEngineLoad.AutoSize = True
        Me.lblEngineLoad.Location = New System.Drawing.Point(85, 53)
        Me.lblEngineLoad.Name = "lblEngineLoad"
        Me.lblEngineLoad.Size = New System.Drawing.Size(13, 13)
        Me.lblEngineLoad.TabIndex = 4
        Me.lblEngineLoad.Text = "--"
        '
        'lblEngineRPM
        '
        Me.lblEngineRPM.AutoSize = True
        Me.lblEngineRPM.Location = New System.Drawing.Point(85, 25)
        Me.lblEngineRPM.Name = "lblEngineRPM"
        Me.lblEngineRPM.Size = New System.Drawing.Size(13, 13)
        Me.lblEngineRPM.TabIndex = 3
        Me.lblEngineRPM.Text = "--"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Advance"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Load"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "RPM"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblConnectionStatus, Me.tsRXTX, Me.tsCommsProgress, Me.tsCommsToGo})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 510)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(877, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblConnectionStatus
        '
        Me.lblConnectionStatus.Name = "lblConnectionStatus"
        Me.lblConnectionStatus.Size = New System.Drawing.Size(104, 17)
        Me.lblConnectionStatus.Text = "NOT CONNECTED"
        '
        'tsRXTX
        '
        Me.tsRXTX.Name = "tsRXTX"
        Me.tsRXTX.Size = New System.Drawing.Size(40, 18)
        Me.tsRXTX.Text = "RX/TX"
        Me.tsRXTX.Visible = False
        '
        'tsCommsProgress
        '
        Me.tsCommsProgress.Name = "tsCommsProgress"
        Me.tsCommsProgress.Size = New System.Drawing.Size(121, 17)
        Me.tsCommsProgress.Visible = False
        '
        'tsCommsToGo
        '
        Me.tsCommsToGo.Name = "tsCommsToGo"
        Me.tsCommsToGo.Size = New System.Drawing.Size(75, 17)
        Me.tsCommsToGo.Text = "Writes Left: 0"
        '
        'btnBurnMap
        '
        Me.btnBurnMap.Enabled = False
        Me.btnBurnMap.Location = New System.Drawing.Point(93, 460)
        Me.btnBurnMap.Name = "btnBurnMap"
        Me.btnBurnMap.Size = New System.Drawing.Size(75, 23)
        Me.btnBurnMap.TabIndex = 4
        Me.btnBurnMap.Text = "Burn Map"
        Me.btnBurnMap.UseVisualStyleBackColor = True
        '
        'btnReadMap
        '
        Me.btnReadMap.Enabled = False
        Me.btnReadMap.Location = New System.Drawing.Point(12, 460)
        Me.btnReadMap.Name = "btnReadMap"
        Me.btnReadMap.Size = New System.Drawing.Size(75, 23)
        Me.btnReadMap.TabIndex = 9
        Me.btnReadMap.Text = "Read Map"
        Me.btnReadMap.UseVisualStyleBackColor = True
        '
        'TabDisplay
        '
        Me.TabDisplay.Controls.Add(Me.tab2DIgnitionMap)
        Me.TabDisplay.Controls.Add(Me.tab3DView)
        Me.TabDisplay.Controls.Add(Me.tabLimiters)
        Me.TabDisplay.Controls.Add(Me.tabLoadMode)
        Me.TabDisplay.Controls.Add(Me.tabTrigger)
        Me.TabDisplay.Location = New System.Drawing.Point(8, 30)
        Me.TabDisplay.Name = "TabDisplay"
        Me.TabDisplay.SelectedIndex = 0
        Me.TabDisplay.Size = New System.Drawing.Size(701, 427)
        Me.TabDisplay.TabIndex = 11
        '
        'tab2DIgnitionMap
        '
        Me.tab2DIgnitionMap.BackColor = System.Drawing.SystemColors.Control
        Me.tab2DIgnitionMap.Controls.Add(Me.DGVMap)
        Me.tab2DIgnitionMap.Location = New System.Drawing.Point(4, 22)
        Me.tab2DIgnitionMap.Name = "tab2DIgnitionMap"
        Me.tab2DIgnitionMap.Padding = New System.Windows.Forms.Padding(3)
        Me.tab2DIgnitionMap.Size = New System.Drawing.Size(693, 401)
        Me.tab2DIgnitionMap.TabIndex = 0
        Me.tab2DIgnitionMap.Text = "Map (2D View)"
        '
        'DGVMap
        '
        Me.DGVMap.AllowUserToAddRows = False
        Me.DGVMap.AllowUserToDeleteRows = False
        Me.DGVMap.AllowUserToResizeColumns = False
        Me.DGVMap.AllowUserToResizeRows = False
        Me.DGVMap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVMap.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.DGVMap.Location = New System.Drawing.Point(7, 7)
        Me.DGVMap.Name = "DGVMap"
        Me.DGVMap.ReadOnly = True
        Me.DGVMap.RowHeadersVisible = False
        Me.DGVMap.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGVMap.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DGVMap.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGVMap.Size = New System.Drawing.Size(683, 388)
        Me.DGVMap.TabIndex = 1
        '
        'tab3DView
        '
        Me.tab3DView.Controls.Add(Me.picGraph)
        Me.tab3DView.Location = New System.Drawing.Point(4, 22)
        Me.tab3DView.Name = "tab3DView"
        Me.tab3DView.Size = New System.Drawing.Size(693, 401)
        Me.tab3DView.TabIndex = 5
        Me.tab3DView.Text = "Map (3D View)"
        Me.tab3DView.UseVisualStyleBackColor = True
        '
        'picGraph
        '
        Me.picGraph.BackColor = System.Drawing.Color.Silver
        Me.picGraph.Location = New System.Drawing.Point(7, 7)
        Me.picGraph.Name = "picGraph"
        Me.picGraph.Size = New System.Drawing.Size(683, 364)
        Me.picGraph.TabIndex = 0
        Me.picGraph.TabStop = False
        '
        'tabLimiters
        '
        Me.tabLimiters.BackColor = System.Drawing.SystemColors.Control
        Me.tabLimiters.Controls.Add(Me.btnTMIAT)
        Me.tabLimiters.Controls.Add(Me.btnTMCLT)
        Me.tabLimiters.Controls.Add(Me.btnTMLOAD)
        Me.tabLimiters.Controls.Add(Me.btnTMRPM)
        Me.tabLimiters.Controls.Add(Me.Label17)
        Me.tabLimiters.Controls.Add(Me.lblAuxHyst)
        Me.tabLimiters.Controls.Add(Me.lblAuxTriggerPoint)
        Me.tabLimiters.Controls.Add(Me.lblShiftLightRPM)
        Me.tabLimiters.Controls.Add(Me.lblLaunchRPM)
        Me.tabLimiters.Controls.Add(Me.lblAuxHyst2)
        Me.tabLimiters.Controls.Add(Me.Label22)
        Me.tabLimiters.Controls.Add(Me.Label21)
        Me.tabLimiters.Controls.Add(Me.Label6)
        Me.tabLimiters.Controls.Add(Me.lblHardCut)
        Me.tabLimiters.Controls.Add(Me.Label8)
        Me.tabLimiters.Controls.Add(Me.lblSoftCut)
        Me.tabLimiters.Controls.Add(Me.Label4)
        Me.tabLimiters.Location = New System.Drawing.Point(4, 22)
        Me.tabLimiters.Name = "tabLimiters"
        Me.tabLimiters.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLimiters.Size = New System.Drawing.Size(693, 401)
        Me.tabLimiters.TabIndex = 1
        Me.tabLimiters.Text = "Limiters & Outputs"
        '
        'btnTMIAT
        '
        Me.btnTMIAT.Location = New System.Drawing.Point(270, 184)
        Me.btnTMIAT.Name = "btnTMIAT"
        Me.btnTMIAT.Size = New System.Drawing.Size(48, 25)
        Me.btnTMIAT.TabIndex = 8
        Me.btnTMIAT.Text = "IAT"
        Me.btnTMIAT.UseVisualStyleBackColor = True
        '
        'btnTMCLT
        '
        Me.btnTMCLT.Location = New System.Drawing.Point(216, 184)
        Me.btnTMCLT.Name = "btnTMCLT"
        Me.btnTMCLT.Size = New System.Drawing.Size(48, 25)
        Me.btnTMCLT.TabIndex = 8
        Me.btnTMCLT.Text = "CLT"
        Me.btnTMCLT.UseVisualStyleBackColor = True
        '
        'btnTMLOAD
        '
        Me.btnTMLOAD.Location = New System.Drawing.Point(270, 157)
        Me.btnTMLOAD.Name = "btnTMLOAD"
        Me.btnTMLOAD.Size = New System.Drawing.Size(48, 25)
        Me.btnTMLOAD.TabIndex = 8
        Me.btnTMLOAD.Text = "LOAD"
        Me.btnTMLOAD.UseVisualStyleBackColor = True
        '
        'btnTMRPM
        '
        Me.btnTMRPM.Location = New System.Drawing.Point(216, 157)
        Me.btnTMRPM.Name = "btnTMRPM"
        Me.btnTMRPM.Size = New System.Drawing.Size(48, 25)
        Me.btnTMRPM.TabIndex = 8
        Me.btnTMRPM.Text = "RPM"
        Me.btnTMRPM.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(68, 13)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(159, 13)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "Double Click Value to change it."
        '
        'lblAuxHyst
        '
        Me.lblAuxHyst.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAuxHyst.Location = New System.Drawing.Point(101, 189)
        Me.lblAuxHyst.Name = "lblAuxHyst"
        Me.lblAuxHyst.Size = New System.Drawing.Size(100, 16)
        Me.lblAuxHyst.TabIndex = 6
        Me.lblAuxHyst.Text = "###"
        '
        'lblAuxTriggerPoint
        '
        Me.lblAuxTriggerPoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAuxTriggerPoint.Location = New System.Drawing.Point(101, 161)
        Me.lblAuxTriggerPoint.Name = "lblAuxTriggerPoint"
        Me.lblAuxTriggerPoint.Size = New System.Drawing.Size(100, 16)
        Me.lblAuxTriggerPoint.TabIndex = 6
        Me.lblAuxTriggerPoint.Text = "###"
        '
        'lblShiftLightRPM
        '
        Me.lblShiftLightRPM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblShiftLightRPM.Location = New System.Drawing.Point(101, 123)
        Me.lblShiftLightRPM.Name = "lblShiftLightRPM"
        Me.lblShiftLightRPM.Size = New System.Drawing.Size(100, 15)
        Me.lblShiftLightRPM.TabIndex = 6
        Me.lblShiftLightRPM.Text = "###"
        '
        'lblLaunchRPM
        '
        Me.lblLaunchRPM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLaunchRPM.Location = New System.Drawing.Point(101, 89)
        Me.lblLaunchRPM.Name = "lblLaunchRPM"
        Me.lblLaunchRPM.Size = New System.Drawing.Size(100, 15)
        Me.lblLaunchRPM.TabIndex = 6
        Me.lblLaunchRPM.Text = "###"
        '
        'lblAuxHyst2
        '
        Me.lblAuxHyst2.AutoSize = True
        Me.lblAuxHyst2.Location = New System.Drawing.Point(43, 190)
        Me.lblAuxHyst2.Name = "lblAuxHyst2"
        Me.lblAuxHyst2.Size = New System.Drawing.Size(52, 13)
        Me.lblAuxHyst2.TabIndex = 5
        Me.lblAuxHyst2.Text = "Aux Hyst:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(4, 161)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(91, 13)
        Me.Label22.TabIndex = 5
        Me.Label22.Text = "Aux Trigger Point:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(41, 123)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(57, 13)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Shift Light:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Launch RPM:"
        '
        'lblHardCut
        '
        Me.lblHardCut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHardCut.Location = New System.Drawing.Point(101, 42)
        Me.lblHardCut.Name = "lblHardCut"
        Me.lblHardCut.Size = New System.Drawing.Size(100, 15)
        Me.lblHardCut.TabIndex = 4
        Me.lblHardCut.Text = "###"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(45, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Hard Cut:"
        '
        'lblSoftCut
        '
        Me.lblSoftCut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSoftCut.Location = New System.Drawing.Point(101, 65)
        Me.lblSoftCut.Name = "lblSoftCut"
        Me.lblSoftCut.Size = New System.Drawing.Size(100, 15)
        Me.lblSoftCut.TabIndex = 2
        Me.lblSoftCut.Text = "###"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(49, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Soft Cut:"
        '
        'tabLoadMode
        '
        Me.tabLoadMode.BackColor = System.Drawing.SystemColors.Control
        Me.tabLoadMode.Controls.Add(Me.lblLoadVHider)
        Me.tabLoadMode.Controls.Add(Me.Label7)
        Me.tabLoadMode.Controls.Add(Me.cmbLoadMode)
        Me.tabLoadMode.Controls.Add(Me.lblMAPHide)
        Me.tabLoadMode.Controls.Add(Me.lblTPSHide)
        Me.tabLoadMode.Controls.Add(Me.btnChangeLoadMode)
        Me.tabLoadMode.Controls.Add(Me.Label9)
        Me.tabLoadMode.Controls.Add(Me.Label14)
        Me.tabLoadMode.Controls.Add(Me.pbLOADMAPKPa)
        Me.tabLoadMode.Controls.Add(Me.lblLoadMAPKPa)
        Me.tabLoadMode.Controls.Add(Me.Label16)
        Me.tabLoadMode.Controls.Add(Me.lblTPSNotCalibrated)
        Me.tabLoadMode.Controls.Add(Me.lblTPSpc2)
        Me.tabLoadMode.Controls.Add(Me.Label12)
        Me.tabLoadMode.Controls.Add(Me.lblTPSpc1)
        Me.tabLoadMode.Controls.Add(Me.pbTPSPercent)
        Me.tabLoadMode.Controls.Add(Me.Label10)
        Me.tabLoadMode.Controls.Add(Me.pbLoadVolts)
        Me.tabLoadMode.Controls.Add(Me.lblTPSPercent)
        Me.tabLoadMode.Controls.Add(Me.lblTPSpc3)
        Me.tabLoadMode.Controls.Add(Me.lblLoadMode)
        Me.tabLoadMode.Controls.Add(Me.Label11)
        Me.tabLoadMode.Controls.Add(Me.lblLoadVolts)
        Me.tabLoadMode.Controls.Add(Me.Label13)
        Me.tabLoadMode.Location = New System.Drawing.Point(4, 22)
        Me.tabLoadMode.Name = "tabLoadMode"
        Me.tabLoadMode.Size = New System.Drawing.Size(693, 401)
        Me.tabLoadMode.TabIndex = 2
        Me.tabLoadMode.Text = "Load Mode"
        '
        'lblLoadVHider
        '
        Me.lblLoadVHider.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadVHider.Location = New System.Drawing.Point(29, 44)
        Me.lblLoadVHider.Name = "lblLoadVHider"
        Me.lblLoadVHider.Size = New System.Drawing.Size(499, 21)
        Me.lblLoadVHider.TabIndex = 26
        Me.lblLoadVHider.Text = "LOAD IS SET AT 0% IN 2D MODE"
        Me.lblLoadVHider.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLoadVHider.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(3, 385)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(685, 16)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Note that when using external MAP sensors, Load is still represented in the map 0" & _
    "-255, which may not be exact KPA!"
        '
        'cmbLoadMode
        '
        Me.cmbLoadMode.FormattingEnabled = True
        Me.cmbLoadMode.Items.AddRange(New Object() {"2D/Off (0% Load Always)", "Throttle Position", "Internal 21psi MAP Sensor", "External 3-Bar MAP", "External Generic MAP Sensor", "(Fast) External Generic MAP"})
        Me.cmbLoadMode.Location = New System.Drawing.Point(320, 9)
        Me.cmbLoadMode.Name = "cmbLoadMode"
        Me.cmbLoadMode.Size = New System.Drawing.Size(158, 21)
        Me.cmbLoadMode.TabIndex = 24
        Me.cmbLoadMode.Text = "Select..."
        '
        'lblMAPHide
        '
        Me.lblMAPHide.Location = New System.Drawing.Point(29, 94)
        Me.lblMAPHide.Name = "lblMAPHide"
        Me.lblMAPHide.Size = New System.Drawing.Size(499, 21)
        Me.lblMAPHide.TabIndex = 23
        Me.lblMAPHide.Text = " "
        Me.lblMAPHide.Visible = False
        '
        'lblTPSHide
        '
        Me.lblTPSHide.Location = New System.Drawing.Point(40, 75)
        Me.lblTPSHide.Name = "lblTPSHide"
        Me.lblTPSHide.Size = New System.Drawing.Size(499, 21)
        Me.lblTPSHide.TabIndex = 23
        Me.lblTPSHide.Visible = False
        '
        'btnChangeLoadMode
        '
        Me.btnChangeLoadMode.Location = New System.Drawing.Point(484, 7)
        Me.btnChangeLoadMode.Name = "btnChangeLoadMode"
        Me.btnChangeLoadMode.Size = New System.Drawing.Size(114, 23)
        Me.btnChangeLoadMode.TabIndex = 22
        Me.btnChangeLoadMode.Text = "Change Load Mode"
        Me.btnChangeLoadMode.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(463, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "400"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(210, 99)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(13, 13)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "0"
        '
        'pbLOADMAPKPa
        '
        Me.pbLOADMAPKPa.Location = New System.Drawing.Point(237, 99)
        Me.pbLOADMAPKPa.Maximum = 400
        Me.pbLOADMAPKPa.Name = "pbLOADMAPKPa"
        Me.pbLOADMAPKPa.Size = New System.Drawing.Size(220, 13)
        Me.pbLOADMAPKPa.Step = 1
        Me.pbLOADMAPKPa.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbLOADMAPKPa.TabIndex = 19
        '
        'lblLoadMAPKPa
        '
        Me.lblLoadMAPKPa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLoadMAPKPa.Location = New System.Drawing.Point(105, 99)
        Me.lblLoadMAPKPa.Name = "lblLoadMAPKPa"
        Me.lblLoadMAPKPa.Size = New System.Drawing.Size(100, 15)
        Me.lblLoadMAPKPa.TabIndex = 18
        Me.lblLoadMAPKPa.Text = "###"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(37, 100)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 13)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "MAP (KPa):"
        '
        'lblTPSNotCalibrated
        '
        Me.lblTPSNotCalibrated.AutoSize = True
        Me.lblTPSNotCalibrated.BackColor = System.Drawing.Color.Red
        Me.lblTPSNotCalibrated.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTPSNotCalibrated.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lblTPSNotCalibrated.Location = New System.Drawing.Point(104, 78)
        Me.lblTPSNotCalibrated.Name = "lblTPSNotCalibrated"
        Me.lblTPSNotCalibrated.Size = New System.Drawing.Size(102, 15)
        Me.lblTPSNotCalibrated.TabIndex = 16
        Me.lblTPSNotCalibrated.Text = "NOT CALIBRATED"
        '
        'lblTPSpc2
        '
        Me.lblTPSpc2.AutoSize = True
        Me.lblTPSpc2.Location = New System.Drawing.Point(463, 78)
        Me.lblTPSpc2.Name = "lblTPSpc2"
        Me.lblTPSpc2.Size = New System.Drawing.Size(33, 13)
        Me.lblTPSpc2.TabIndex = 15
        Me.lblTPSpc2.Text = "100%"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(464, 45)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(20, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "5V"
        '
        'lblTPSpc1
        '
        Me.lblTPSpc1.AutoSize = True
        Me.lblTPSpc1.Location = New System.Drawing.Point(210, 78)
        Me.lblTPSpc1.Name = "lblTPSpc1"
        Me.lblTPSpc1.Size = New System.Drawing.Size(21, 13)
        Me.lblTPSpc1.TabIndex = 14
        Me.lblTPSpc1.Text = "0%"
        '
        'pbTPSPercent
        '
        Me.pbTPSPercent.Location = New System.Drawing.Point(237, 78)
        Me.pbTPSPercent.Name = "pbTPSPercent"
        Me.pbTPSPercent.Size = New System.Drawing.Size(220, 13)
        Me.pbTPSPercent.Step = 1
        Me.pbTPSPercent.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbTPSPercent.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(212, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "0V"
        '
        'pbLoadVolts
        '
        Me.pbLoadVolts.Location = New System.Drawing.Point(238, 44)
        Me.pbLoadVolts.Maximum = 500
        Me.pbLoadVolts.Name = "pbLoadVolts"
        Me.pbLoadVolts.Size = New System.Drawing.Size(220, 13)
        Me.pbLoadVolts.Step = 1
        Me.pbLoadVolts.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbLoadVolts.TabIndex = 13
        '
        'lblTPSPercent
        '
        Me.lblTPSPercent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTPSPercent.Location = New System.Drawing.Point(105, 78)
        Me.lblTPSPercent.Name = "lblTPSPercent"
        Me.lblTPSPercent.Size = New System.Drawing.Size(100, 15)
        Me.lblTPSPercent.TabIndex = 12
        Me.lblTPSPercent.Text = "###"
        '
        'lblTPSpc3
        '
        Me.lblTPSpc3.AutoSize = True
        Me.lblTPSpc3.Location = New System.Drawing.Point(57, 79)
        Me.lblTPSpc3.Name = "lblTPSpc3"
        Me.lblTPSpc3.Size = New System.Drawing.Size(42, 13)
        Me.lblTPSpc3.TabIndex = 11
        Me.lblTPSpc3.Text = "TPS %:"
        '
        'lblLoadMode
        '
        Me.lblLoadMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLoadMode.Location = New System.Drawing.Point(106, 13)
        Me.lblLoadMode.Name = "lblLoadMode"
        Me.lblLoadMode.Size = New System.Drawing.Size(100, 15)
        Me.lblLoadMode.TabIndex = 10
        Me.lblLoadMode.Text = "###"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(29, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Load Source:"
        '
        'lblLoadVolts
        '
        Me.lblLoadVolts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLoadVolts.Location = New System.Drawing.Point(106, 44)
        Me.lblLoadVolts.Name = "lblLoadVolts"
        Me.lblLoadVolts.Size = New System.Drawing.Size(100, 15)
        Me.lblLoadVolts.TabIndex = 8
        Me.lblLoadVolts.Text = "###"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(40, 45)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "Load Volts:"
        '
        'tabTrigger
        '
        Me.tabTrigger.Controls.Add(Me.Label29)
        Me.tabTrigger.Controls.Add(Me.btn6028)
        Me.tabTrigger.Controls.Add(Me.Label28)
        Me.tabTrigger.Controls.Add(Me.btn3618)
        Me.tabTrigger.Controls.Add(Me.Label26)
        Me.tabTrigger.Controls.Add(Me.btn6026)
        Me.tabTrigger.Controls.Add(Me.lblLSC)
        Me.tabTrigger.Controls.Add(Me.lblBaseOffsetAngle)
        Me.tabTrigger.Controls.Add(Me.Label25)
        Me.tabTrigger.Controls.Add(Me.Label24)
        Me.tabTrigger.Controls.Add(Me.Label23)
        Me.tabTrigger.Controls.Add(Me.Label15)
        Me.tabTrigger.Controls.Add(Me.Label20)
        Me.tabTrigger.Controls.Add(Me.Label19)
        Me.tabTrigger.Controls.Add(Me.Label18)
        Me.tabTrigger.Controls.Add(Me.btnTM3616)
        Me.tabTrigger.Controls.Add(Me.btnTM602)
        Me.tabTrigger.Controls.Add(Me.btnTM3614)
        Me.tabTrigger.Location = New System.Drawing.Point(4, 22)
        Me.tabTrigger.Name = "tabTrigger"
        Me.tabTrigger.Size = New System.Drawing.Size(693, 401)
        Me.tabTrigger.TabIndex = 6
        Me.tabTrigger.Text = "Trigger Wheel"
        Me.tabTrigger.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(126, 220)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(219, 13)
        Me.Label29.TabIndex = 12
        Me.Label29.Text = "Bosch Triggering for EIGHT Cylinder Engines"
        '
        'btn6028
        '
        Me.btn6028.Location = New System.Drawing.Point(27, 213)
        Me.btn6028.Name = "btn6028"
        Me.btn6028.Size = New System.Drawing.Size(93, 26)
        Me.btn6028.TabIndex = 11
        Me.btn6028.Text = "60-2 8 Cyl"
        Me.btn6028.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(126, 100)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(228, 13)
        Me.Label28.TabIndex = 10
        Me.Label28.Text = "8 Cylinder Engines using a 36-1 Trigger Wheel."
        '
        'btn3618
        '
        Me.btn3618.Location = New System.Drawing.Point(27, 88)
        Me.btn3618.Name = "btn3618"
        Me.btn3618.Size = New System.Drawing.Size(93, 26)
        Me.btn3618.TabIndex = 9
        Me.btn3618.Text = "36-1 8 Cyl"
        Me.btn3618.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(126, 188)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(203, 13)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "Bosch Triggering for SIX Cylinder Engines"
        '
        'btn6026
        '
        Me.btn6026.Location = New System.Drawing.Point(27, 181)
        Me.btn6026.Name = "btn6026"
        Me.btn6026.Size = New System.Drawing.Size(93, 26)
        Me.btn6026.TabIndex = 7
        Me.btn6026.Text = "60-2 6 Cyl"
        Me.btn6026.UseVisualStyleBackColor = True
        '
        'lblLSC
        '
        Me.lblLSC.AutoSize = True
        Me.lblLSC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLSC.Location = New System.Drawing.Point(462, 250)
        Me.lblLSC.Name = "lblLSC"
        Me.lblLSC.Size = New System.Drawing.Size(24, 16)
        Me.lblLSC.TabIndex = 6
        Me.lblLSC.Text = "##"
        '
        'lblBaseOffsetAngle
        '
        Me.lblBaseOffsetAngle.AutoSize = True
        Me.lblBaseOffsetAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaseOffsetAngle.Location = New System.Drawing.Point(278, 250)
        Me.lblBaseOffsetAngle.Name = "lblBaseOffsetAngle"
        Me.lblBaseOffsetAngle.Size = New System.Drawing.Size(24, 16)
        Me.lblBaseOffsetAngle.TabIndex = 6
        Me.lblBaseOffsetAngle.Text = "##"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(345, 252)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(111, 13)
        Me.Label25.TabIndex = 5
        Me.Label25.Text = "LOST SYNC COUNT:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(177, 252)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(95, 13)
        Me.Label24.TabIndex = 5
        Me.Label24.Text = "Base Offset Angle:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(177, 326)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(315, 13)
        Me.Label23.TabIndex = 4
        Me.Label23.Text = "To calculate coil wiring/Firing order see video guide on YouTube."
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(80, 281)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(517, 20)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Note incorrect trigger settings may damage your engine/OBVERIA!"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(126, 156)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(296, 13)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Bosch Triggering - BMW, Vauxhall, Peugeot, Citroen, VW etc"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(126, 63)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(228, 13)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "6 Cylinder Engines using a 36-1 Trigger Wheel."
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(126, 30)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(361, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Ford Zetec/Duratec or Generic 36-1 Trigger Wheels on 4 Cylinder Engines."
        '
        'btnTM3616
        '
        Me.btnTM3616.Location = New System.Drawing.Point(27, 56)
        Me.btnTM3616.Name = "btnTM3616"
        Me.btnTM3616.Size = New System.Drawing.Size(93, 26)
        Me.btnTM3616.TabIndex = 1
        Me.btnTM3616.Text = "36-1 6 Cyl"
        Me.btnTM3616.UseVisualStyleBackColor = True
        '
        'btnTM602
        '
        Me.btnTM602.Location = New System.Drawing.Point(27, 149)
        Me.btnTM602.Name = "btnTM602"
        Me.btnTM602.Size = New System.Drawing.Size(93, 26)
        Me.btnTM602.TabIndex = 1
        Me.btnTM602.Text = "60-2 4 Cyl"
        Me.btnTM602.UseVisualStyleBackColor = True
        '
        'btnTM3614
        '
        Me.btnTM3614.Location = New System.Drawing.Point(27, 23)
        Me.btnTM3614.Name = "btnTM3614"
        Me.btnTM3614.Size = New System.Drawing.Size(93, 27)
        Me.btnTM3614.TabIndex = 0
        Me.btnTM3614.Text = "36-1 4 Cyl"
        Me.btnTM3614.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(298, 459)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(181, 24)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "www.OBVERIA.example"
        '
        'picDash
        '
        Me.picDash.Location = New System.Drawing.Point(715, 33)
        Me.picDash.Name = "picDash"
        Me.picDash.Size = New System.Drawing.Size(160, 456)
        Me.picDash.TabIndex = 15
        Me.picDash.TabStop = False
        '
        'OFD1
        '
        Me.OFD1.DefaultExt = "obveria"
        Me.OFD1.FileName = "*.obveria"
        '
        'pbcomms
        '
        Me.pbcomms.Location = New System.Drawing.Point(292, 459)
        Me.pbcomms.Maximum = 300
        Me.pbcomms.Name = "pbcomms"
        Me.pbcomms.Size = New System.Drawing.Size(408, 26)
        Me.pbcomms.TabIndex = 17
        Me.pbcomms.Visible = False
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "obveria"
        Me.SaveFileDialog1.FileName = "controllermap.obveria"
        Me.SaveFileDialog1.Filter = "Obveria Files|*.obveria"
        '
        'chkFollow
        '
        Me.chkFollow.AutoSize = True
        Me.chkFollow.Location = New System.Drawing.Point(174, 463)
        Me.chkFollow.Name = "chkFollow"
        Me.chkFollow.Size = New System.Drawing.Size(96, 17)
        Me.chkFollow.TabIndex = 18
        Me.chkFollow.Text = "FOLLOW ECU"
        Me.chkFollow.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(182, 488)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(336, 13)
        Me.Label27.TabIndex = 20
        Me.Label27.Text = "You can now select cell and press 'backspace' to enter value directly."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(877, 532)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.chkFollow)
        Me.Controls.Add(Me.pbcomms)
        Me.Controls.Add(Me.grpDash)
        Me.Controls.Add(Me.picDash)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TabDisplay)
        Me.Controls.Add(Me.btnReadMap)
        Me.Controls.Add(Me.btnBurnMap)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "OBVERIA Pro | EZ-Tune V1.96 Serials 5500+"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.grpDash.ResumeLayout(False)
        Me.grpDash.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabDisplay.ResumeLayout(False)
        Me.tab2DIgnitionMap.ResumeLayout(False)
        CType(Me.DGVMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab3DView.ResumeLayout(False)
        CType(Me.picGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLimiters.ResumeLayout(False)
        Me.tabLimiters.PerformLayout()
        Me.tabLoadMode.ResumeLayout(False)
        Me.tabLoadMode.PerformLayout()
        Me.tabTrigger.ResumeLayout(False)
        Me.tabTrigger.PerformLayout()
        CType(Me.picDash, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents CommunicationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpDash As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblConnectionStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OpenMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSPortSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnBurnMap As System.Windows.Forms.Button
    Friend WithEvents cmbPort As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblEngineAdvance As System.Windows.Forms.Label
    Friend WithEvents lblEngineLoad As System.Windows.Forms.Label
    Friend WithEvents lblEngineRPM As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnReadMap As System.Windows.Forms.Button
    Friend WithEvents TabDisplay As System.Windows.Forms.TabControl
    Friend WithEvents tab2DIgnitionMap As System.Windows.Forms.TabPage
    Friend WithEvents DGVMap As System.Windows.Forms.DataGridView
    Friend WithEvents tabLimiters As System.Windows.Forms.TabPage
    Friend WithEvents lblHardCut As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblSoftCut As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLaunchRPM As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tabLoadMode As System.Windows.Forms.TabPage
    Friend WithEvents picDash As System.Windows.Forms.PictureBox
    Friend WithEvents tsRXTX As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrRT As System.Windows.Forms.Timer
    Friend WithEvents lblTPSPercent As System.Windows.Forms.Label
    Friend WithEvents lblTPSpc3 As System.Windows.Forms.Label
    Friend WithEvents lblLoadMode As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblLoadVolts As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pbLoadVolts As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTPSpc2 As System.Windows.Forms.Label
    Friend WithEvents lblTPSpc1 As System.Windows.Forms.Label
    Friend WithEvents pbTPSPercent As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTPSNotCalibrated As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents pbLOADMAPKPa As System.Windows.Forms.ProgressBar
    Friend WithEvents lblLoadMAPKPa As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnChangeLoadMode As System.Windows.Forms.Button
    Friend WithEvents lblMAPHide As System.Windows.Forms.Label
    Friend WithEvents lblTPSHide As System.Windows.Forms.Label
    Friend WithEvents cmbLoadMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents OFD1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tab3DView As System.Windows.Forms.TabPage
    Friend WithEvents picGraph As System.Windows.Forms.PictureBox
    Friend WithEvents lblLoadVHider As System.Windows.Forms.Label
    Friend WithEvents pbcomms As System.Windows.Forms.ProgressBar
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tabTrigger As System.Windows.Forms.TabPage
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnTM3616 As System.Windows.Forms.Button
    Friend WithEvents btnTM602 As System.Windows.Forms.Button
    Friend WithEvents btnTM3614 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents chkFollow As System.Windows.Forms.CheckBox
    Friend WithEvents TSNODIZImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblAuxHyst As System.Windows.Forms.Label
    Friend WithEvents lblAuxTriggerPoint As System.Windows.Forms.Label
    Friend WithEvents lblShiftLightRPM As System.Windows.Forms.Label
    Friend WithEvents lblAuxHyst2 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents btnTMIAT As System.Windows.Forms.Button
    Friend WithEvents btnTMCLT As System.Windows.Forms.Button
    Friend WithEvents btnTMLOAD As System.Windows.Forms.Button
    Friend WithEvents btnTMRPM As System.Windows.Forms.Button
    Friend WithEvents lblBaseOffsetAngle As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents lblLSC As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents tsCommsProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsCommsToGo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents btn6026 As System.Windows.Forms.Button
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents btn6028 As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents btn3618 As System.Windows.Forms.Button

End Class
