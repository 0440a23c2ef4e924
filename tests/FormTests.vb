Imports System.Reflection
Imports PridaLio

''' <summary>
''' Runs frmMain through its own controls against the controller that StandInController starts. A
''' click either changes state at once or waits through WaitFor for label text, grid size or button
''' colours. The private DGVMap_KeyUp handler is invoked by reflection, and Dialogs.Closed answers
''' the dialog it opens. Each test disconnects with a second click on Connect before the form
''' closes.
''' </summary>
Public Class FormTests

    ' Shows the form, picks the stand-in's port in File > Port and clicks File > Connect.
    Private Shared Function ConnectedForm(controller As StandInController) As frmMain
        Dim form As New frmMain
        form.Show()
        ' The pseudo-terminal link must be among the ports the form listed when it was shown.
        Assert.Contains(controller.Port, form.cmbPort.Items.Cast(Of String)())
        form.cmbPort.SelectedItem = controller.Port
        form.TSConnect.PerformClick()
        ' A hard cut other than "###" shows that a live frame has reached the labels.
        Assert.True(StandInController.WaitFor(Function() form.lblConnectionStatus.Text = "Live Mode" AndAlso form.DGVMap.RowCount = 16 AndAlso form.lblHardCut.Text <> "###"))
        Return form
    End Function

    <Fact>
    Public Sub ConnectShowsTheControllersMapAndLiveValuesThenDisconnects()
        Using controller As New StandInController("/dev/ttyS91")
            Dim form = ConnectedForm(controller)

            ' Column 0 holds the load, so column 2 is speed bin 1: 500 + 500 = 1000.
            Assert.Equal("1000", form.DGVMap.Columns(2).HeaderText.Trim())
            Assert.Equal("16", form.DGVMap(0, 1).Value.Trim())
            ' The grid indexer takes the column first, so (2, 1) is cell 17, which holds 13.
            Assert.Equal(13, CInt(form.DGVMap(2, 1).Value))
            Assert.Equal("7500", form.lblHardCut.Text.Trim())
            ' The controller's rpm is 3000 + 400·sin, so it stays between 2600 and 3400.
            Assert.InRange(CInt(form.lblEngineRPM.Text), 2600, 3400)

            form.TSConnect.PerformClick()
            Assert.Equal("NOT CONNECTED", form.lblConnectionStatus.Text)
            Assert.Equal("Connect", form.TSConnect.Text)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub KeyOnACellWritesItAndBurnMapStoresTheMap()
        Using controller As New StandInController("/dev/ttyS91")
            Dim form = ConnectedForm(controller)
            form.DGVMap.CurrentCell = form.DGVMap(2, 1)
            Dim keyUp = GetType(frmMain).GetMethod("DGVMap_KeyUp", BindingFlags.NonPublic Or BindingFlags.Instance)

            ' Backspace asks for the value; cancelling it changes nothing.
            Assert.Single(Dialogs.Closed(Sub() keyUp.Invoke(form, New Object() {form.DGVMap, New KeyEventArgs(Keys.Back)})))
            keyUp.Invoke(form, New Object() {form.DGVMap, New KeyEventArgs(Keys.W)})
            form.btnBurnMap.PerformClick()
            Assert.True(StandInController.WaitFor(Function() controller.Log.Contains("request 0A")))
            form.btnReadMap.PerformClick()

            ' The W key is expected to raise cell 17 (row 1 × 16 + column 1) from 13 to 14.
            Assert.Contains("request 00 [17 14]", controller.Log)
            ' Splitting on two occurrences gives three pieces: the map read at connect and the one
            ' from Read Map.
            Assert.True(StandInController.WaitFor(Function() controller.Log.Split(New String() {"request 08"}, StringSplitOptions.None).Length = 3))
            Assert.True(StandInController.WaitFor(Function() CInt(form.DGVMap(2, 1).Value) = 14))
            form.TSConnect.PerformClick()
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LoadModeTriggerWheelAndAuxTriggerShowInTheNextFrames()
        Using controller As New StandInController("/dev/ttyS91")
            Dim form = ConnectedForm(controller)

            ' Each setting is sent with the others as the controller last reported them.
            form.TabDisplay.SelectedTab = form.tabTrigger
            form.btnTM3616.PerformClick()
            Assert.True(StandInController.WaitFor(Function() form.btnTM3616.BackColor = Color.BlueViolet))
            ' Load mode 3 is what the controller started with, and the trigger-wheel change sends
            ' it back unchanged.
            Assert.Equal("Internal 21psi MAP", form.lblLoadMode.Text)
            form.TabDisplay.SelectedTab = form.tabLimiters
            form.btnTMCLT.PerformClick()
            Assert.True(StandInController.WaitFor(Function() form.btnTMCLT.ForeColor = Color.Green))
            ' 3000 is the controller's initial aux trigger point, resent along with the aux
            ' trigger change.
            Assert.Equal("3000", form.lblAuxTriggerPoint.Text.Trim())
            form.TabDisplay.SelectedTab = form.tabLoadMode
            form.cmbLoadMode.SelectedIndex = 3
            form.btnChangeLoadMode.PerformClick()
            Assert.True(StandInController.WaitFor(Function() form.lblLoadMode.Text = "External 3BAR"))
            form.TSConnect.PerformClick()
            form.Close()
        End Using
    End Sub

End Class
