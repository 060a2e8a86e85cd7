' The panel, the board link and the host's events: jobs 1 to 7, 12 and 13 of JOBS.md.
Public Class PanelTests
    ' Device 33: cell 2 (pin 7) shows LED 1, cell 3 (pin 6) LED 2 inverted, cell 4 (pin 5) LED 3
    ' flashing.
    Friend Const Map33 As String = "[UCCNC_USBLED_config_2550DPM]" & vbLf & "Row0=0,N,N,0,N,N,1,N,N,2,Y,N,3,N,Y,0,N,N,0,N,N,0,N,N" & vbLf
    ''' <summary>
    ''' For device 33's maps here, ports B to E stay zero and only port A varies. Cell c of row 0 is
    ''' character c of A's bit string, so A:00100000 is cell 2.
    ''' </summary>
    Private Const NoPorts As String = " B:00000000 C:00000000 D:00000000 E:00000000"

    <Fact>
    Public Sub Identity()
        ' Getproperties_event is called on a fresh plug-in, without Init_event.
        Dim props As Plugininterface.Entry.Pluginproperties = New UCCNCplugin().Getproperties_event(New Plugininterface.Entry.Pluginproperties())
        Assert.Equal("USB LED panel", props.pluginname)
        Assert.Equal("John Sample", props.author)
        Assert.Equal(GetType(UCCNCplugin).Assembly.GetName().Version.ToString(), props.pluginversion)
    End Sub

    <Fact>
    Public Sub StartupShowsLastDeviceAndUnlocks()
        ' With no board but LastDevice=65 in the profile, the panel starts in device 65's layout
        ' and logs that no device was found.
        Using host As New HostRun(0, "[UCCNC_USBLED_config]" & vbLf & "LastDevice=65")
            Assert.Empty(Application.OpenForms.OfType(Of Wait)())
            Assert.True(host.Panel.Visible)
            Assert.Contains("Device not found", host.Log)
            Assert.Equal("Port E", host.Panel.lbRow4.Text)
            Assert.True(PluginForm.aLEDs(39).Visible)
            ' Cell 0 is hidden in device 65's layout.
            Assert.False(PluginForm.aLEDs(0).Visible)
            ' The mode, auto-hide, configure and hide controls stay locked until the first host
            ' loop.
            Assert.False(host.Panel.gbLEDMode.Enabled)
            host.Loops(1)
            Assert.True(host.Panel.gbLEDMode.Enabled And host.Panel.cbAutoHide.Enabled And host.Panel.btnConfig.Enabled And host.Panel.btnHide.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NormalModeMirrorsHostLeds()
        Using host As New HostRun(33, Map33)
            host.Started()
            ' No host LED is lit, yet cell 3 is on because LED 2 is inverted. On the board that is
            ' bit 4 of port A, 00010000.
            Assert.Equal({3}, HostRun.LitCells())
            Assert.Equal("Board ports A:00010000" & NoPorts, host.LastBoard("Board ports"))
            ' LED 1 lights cell 2, and LED 2, being inverted, now turns cell 3 off, giving
            ' A:00100000.
            host.UC.LitLEDs.UnionWith({1, 2})
            host.Loops(1)
            Assert.Equal({2}, HostRun.LitCells())
            Assert.Equal("Board ports A:00100000" & NoPorts, host.LastBoard("Board ports"))
        End Using
    End Sub

    ' A flashing bit goes off every 4 loops, on the panel too; full invert flips only the board.
    <Fact>
    Public Sub FlashAndFullInvert()
        ' Map33 ends in a line break, so FullInvert=True lands in the same device section.
        Using host As New HostRun(33, Map33 & "FullInvert=True")
            host.Started()
            host.UC.LitLEDs.Add(3)
            Dim board As New HashSet(Of String)
            Dim panel As New HashSet(Of String)
            For i As Integer = 1 To 8
                host.Loops(1)
                board.Add(host.LastBoard("Board ports"))
                panel.Add(String.Join(",", HostRun.LitCells()))
            Next
            ' LED 2 is off and inverted, so cell 3 is on, while LED 3 flashes on cell 4. The panel
            ' shows 3 or 3,4, and the board shows the opposite: A:11100111 has cells 3 and 4 low,
            ' A:11101111 only cell 3, with B to E all high.
            Assert.Equal({"Board ports A:11100111 B:11111111 C:11111111 D:11111111 E:11111111", "Board ports A:11101111 B:11111111 C:11111111 D:11111111 E:11111111"}, board.OrderBy(Function(s) s))
            Assert.Equal({"3", "3,4"}, panel.OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub PanelModes()
        Using host As New HostRun(33, Map33)
            host.Started()
            host.Panel.rbAllOn.Checked = True
            host.Loops(1)
            ' All on lights the 18 cells of device 33.
            Assert.Equal(18, HostRun.LitCells().Length)
            Assert.Equal("Board ports: all outputs high", host.LastBoard("Board ports"))
            host.Panel.rbAllOff.Checked = True
            host.Loops(1)
            Assert.Empty(HostRun.LitCells())
            Assert.Equal("Board ports: all outputs low", host.LastBoard("Board ports"))
            ' Flash mode walks a single lit cell: cell 2 after one loop, then cell 3 after five
            ' loops in all.
            host.Panel.rbFlash.Checked = True
            host.Loops(1)
            Assert.Equal({2}, HostRun.LitCells())
            Assert.Equal("Board ports A:00100000" & NoPorts, host.LastBoard("Board ports"))
            host.Loops(4)
            Assert.Equal({3}, HostRun.LitCells())
            Assert.Equal("Board ports A:00010000" & NoPorts, host.LastBoard("Board ports"))
            host.Panel.rbNormal.Checked = True
            host.UC.LitLEDs.Add(1)
            host.Loops(1)
            ' Back in normal mode, LED 1 on and the inverted LED 2 off light cells 2 and 3, giving
            ' A:00110000.
            Assert.Equal({2, 3}, HostRun.LitCells())
            Assert.Equal("Board ports A:00110000" & NoPorts, host.LastBoard("Board ports"))
        End Using
    End Sub

    ' The walking bit moves every 5 loops and after the last cell of the device starts again.
    <Fact>
    Public Sub FlashCycleWrapsToFirstCell()
        ' With no board, device 33's cells are walked. 85 loops advance 17 times to the 18th
        ' entry, cell 23, and 5 more loops wrap back to cell 2.
        Using host As New HostRun(0)
            host.Started()
            host.Panel.rbFlash.Checked = True
            host.Loops(85)
            Assert.Equal({23}, HostRun.LitCells())
            host.Loops(5)
            Assert.Equal({2}, HostRun.LitCells())
        End Using
    End Sub

    <Fact>
    Public Sub HideAutoHideAndShow()
        Using host As New HostRun(0)
            host.Started()
            host.Panel.btnHide.PerformClick()
            Assert.False(host.Panel.Visible)
            host.Plugin.Showup_event()
            Assert.True(host.Panel.Visible)
            ' Auto hide does not hide the panel on the next loop. It disappears later, and Pump
            ' waits up to 10 s for that.
            host.Panel.cbAutoHide.Checked = True
            host.Loops(1)
            Assert.True(host.Panel.Visible)
            host.Pump(Function() Not host.Panel.Visible)
            Assert.False(host.Panel.Visible)
            ' Showup_event brings the panel back after an auto hide as well.
            host.Plugin.Showup_event()
            Assert.True(host.Panel.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub BoardUnpluggedAndPlugged()
        Using host As New HostRun(33)
            host.Started()
            Assert.Contains("PIC18F2550 Direct port mode" & vbNewLine, host.Log)
            ' Two loops let the posted unplug events be handled before the log is checked.
            HIDDLLInterface.Unplug()
            host.Loops(2)
            Assert.Contains("Device disconnected", host.Log)
            Assert.False(host.Plugin.USBConnected)
            ' A type-65 board plugged in again is identified and switches the panel to the Port E
            ' layout.
            HIDDLLInterface.Plug(65)
            host.Loops(3)
            Assert.Contains("Device connected", host.Log)
            Assert.Contains("PIC18F4550 Direct port mode", host.Log)
            Assert.True(host.Plugin.USBConnected)
            Assert.Equal("Port E", host.Panel.lbRow4.Text)
            Assert.True(PluginForm.aLEDs(39).Visible)
        End Using
    End Sub

    ' A board type that the plug-in does not know, and a reply that it does not know, are logged.
    <Fact>
    Public Sub UnknownBoardAndReplyAreLogged()
        ' Type 67 is logged as unknown, yet the panel keeps the Port E row.
        Using host As New HostRun(67)
            host.Started()
            Assert.Contains("UNKNOWN device!", host.Log)
            Assert.Equal("Port E", host.Panel.lbRow4.Text)
            UCCNCplugin.BufferOut(1) = 99
            host.Plugin.WriteHIDData()
            host.Loops(1)
            Assert.Contains("?HID: 99", host.Log)
        End Using
    End Sub

    <Fact>
    Public Sub I2CLcdAndKeypad()
        ' Type 35 adds the I2C LCD. LoopDuringI2CTasks keeps Loop_event running while the plug-in
        ' waits for I2C replies.
        Using host As New HostRun(35), hostLoop As New LoopDuringI2CTasks(host.Plugin)
            host.UC.Xpos = 1.5
            host.UC.Ypos = -2
            host.UC.Apos = 90
            host.Started()
            ' The loop waits until the fourth LCD line has been written.
            host.LoopUntil(Function() host.BoardOutput.Contains("|A:   90.0000"))
            Assert.Contains("PIC18F2550 Direct port mode + I2C", host.Log)
            Assert.Contains("Discovery: YNNNNNNN OK", host.Log)
            ' Each line holds the axis letter and a colon, then the value right-aligned in 10
            ' characters with 4 decimals, padded to 20. For example, 1.5 becomes X:    1.5000.
            Assert.Contains("|X:    1.5000        |" & vbLf & "|Y:   -2.0000        |" & vbLf & "|Z:    0.0000        |" & vbLf & "|A:   90.0000        |", host.BoardOutput)
            host.UC.Zpos = 0.25
            host.UC.Xpos = 1234.5
            ' Four loops are enough for the changed positions to reach the LCD. 1234.5 fills the
            ' whole 10-character field.
            host.Loops(4)
            Assert.Contains("|Z:    0.2500        |", host.BoardOutput)
            Assert.Contains("|X: 1234.5000        |", host.BoardOutput)
            ' The keypad value is read back from the expander and logged as GPIOA. It is reset to
            ' 0 afterwards so that later reads see 0.
            HIDDLLInterface.SetKeypad(5)
            host.LoopUntil(Function() host.Log.Contains("GPIOA"))
            HIDDLLInterface.SetKeypad(0)
            Assert.Contains("GPIOA: 5", host.Log)
        End Using
    End Sub

    <Fact>
    Public Sub ShutdownStoresSettingsAndSwitchesBoardOff()
        Using host As New HostRun(35)
            host.Started()
            host.LoopUntil(Function() host.BoardOutput.Contains("|A:"))
            ' Shutdown returns once the panel is disposed.
            host.Shutdown()
            Dim profile As String = host.Profile()
            Assert.Contains("[Plugins_callstartup]" & vbLf & "UCCNC_USBLED.dll=True", profile)
            ' LastDevice records the attached board's type, 35, followed by AutoHide.
            Assert.Contains("LastDevice=35" & vbLf & "AutoHide=False", profile)
            Assert.Matches("MainWindowPos=\d+,\d+", profile)
            ' The board's last output is all outputs low, then LCD off.
            Assert.EndsWith("Board ports: all outputs low" & vbLf & "Board LCD: off" & vbLf, host.BoardOutput)
            Assert.Equal(0, HIDDLLInterface.hidGetHandle(UCCNCplugin.VendorID, UCCNCplugin.ProductID))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureWithPanelClosed()
        Using host As New HostRun(0)
            host.Started()
            ' The panel is closed and disposed before Configure_event is called.
            host.Panel.Close()
            host.Pump(Function() host.Panel.IsDisposed)
            Dim shown As Boolean = False
            ' Configure_event then shows a Configure error message and opens no configuration
            ' window.
            HostRun.WhenShown("Configure error", Sub(f)
                                                     shown = True
                                                     f.Close()
                                                 End Sub)
            host.Plugin.Configure_event()
            Assert.True(shown)
            Assert.Null(HostRun.Config())
        End Using
    End Sub
End Class
