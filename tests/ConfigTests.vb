' The configuration window, the LED picker, About and the LED descriptions: jobs 8 to 11.
Public Class ConfigTests
    ''' <summary>
    ''' These are the cells that device 33's panel and configuration window show, 18 in all. Entries
    ''' 16, 18, 19 and 20 are absent, so those cells stay hidden.
    ''' </summary>
    Private Shared ReadOnly Pins33() As Integer = {2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 17, 21, 22, 23}

    ''' <summary>
    ''' Carriage returns are dropped, so the expected strings use vbLf alone whatever line ends the
    ''' tooltip holds.
    ''' </summary>
    Private Shared Function Tip(ByVal host As HostRun, ByVal Cell As Integer) As String
        Return host.Panel.ttLED.GetToolTip(PluginForm.aLEDs(Cell)).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub ConfigWindowEditsAndSaves()
        Using host As New HostRun(0)
            host.Started()
            ' Opening through the panel button and then through Configure_event must still leave
            ' exactly one configuration window.
            host.Panel.btnConfig.PerformClick()
            host.Plugin.Configure_event()
            Assert.Single(Application.OpenForms.OfType(Of ConfigForm)())
            ' Jogging in the host stays disabled while the window is open and is enabled again
            ' once it closes.
            Assert.True(host.UC.JogDisabled)
            Dim cfg As ConfigForm = HostRun.Config()
            Assert.Equal(Pins33, HostRun.VisibleCells(cfg.Controls.OfType(Of NumericUpDown)()))
            ' There are two check boxes per visible cell, 36 for the 18 cells. The full-invert box
            ' is left out of the count.
            Assert.Equal(Pins33.Length * 2, cfg.Controls.OfType(Of CheckBox)().Count(Function(c) c.Visible AndAlso c IsNot cfg.cbFullInvert))
            Assert.StartsWith("Set UCCNC LED ID - Double click to select from list" & vbNewLine & "Pin 7", cfg.ttConfig.GetToolTip(HostRun.Field(2)))
            ' A change to a field marks the title with a trailing asterisk and updates the panel
            ' tooltip at once, before any save.
            HostRun.Field(2).Value = 12
            Assert.EndsWith(" *", cfg.Text)
            Assert.StartsWith("Pin 7 -> LED 12", Tip(host, 2))
            ' The new mapping works before saving: with host LED 12 on, cell 2 lights after one
            ' loop.
            host.UC.LitLEDs.Add(12)
            host.Loops(1)
            Assert.Equal({2}, HostRun.LitCells())
            cfg.btnSave.PerformClick()
            Assert.DoesNotContain("*", cfg.Text)
            ' Row0 holds cells 0 to 7 as LED,invert,flash triples, so the 12 in the third triple
            ' is cell 2. With no board, the section is that of the 2550 direct-port device chosen
            ' in the list.
            Assert.Contains("[UCCNC_USBLED_config_2550DPM]" & vbLf & "FullInvert=False" & vbLf & "Row0=0,N,N,0,N,N,12,N,N,0,N,N,0,N,N,0,N,N,0,N,N,0,N,N" & vbLf & "Row1=", host.Profile())
            cfg.btnClose.PerformClick()
            Assert.Null(HostRun.Config())
            Assert.False(host.UC.JogDisabled)
        End Using
    End Sub

    ' Close after a change asks "Save changes?"; No puts the old map back and saves nothing.
    <Fact>
    Public Sub CloseAfterChangeAsksAndNoRestores()
        ' Map33 puts LED 1 on cell 2, so the restored value can be told apart from the edited 12.
        Using host As New HostRun(0, PanelTests.Map33)
            host.Started()
            host.Plugin.Configure_event()
            Dim cfg As ConfigForm = HostRun.Config()
            HostRun.Field(2).Value = 12
            cfg.cbFullInvert.Checked = True
            Dim asked As Boolean = False
            HostRun.WhenShown("Warning", Sub(f)
                                             asked = True
                                             f.DialogResult = DialogResult.No
                                         End Sub)
            cfg.btnClose.PerformClick()
            Assert.True(asked)
            Assert.Null(HostRun.Config())
            ' The vbLf after LED 1 tells the restored mapping apart from LED 12, whose text starts
            ' the same way.
            Assert.StartsWith("Pin 7 -> LED 1" & vbLf, Tip(host, 2))
            ' FullInvert goes back to False as well, and no 12,N,N triple reaches the profile.
            Assert.False(host.Plugin.FullInvert)
            Assert.DoesNotContain("12,N,N", host.Profile())
        End Using
    End Sub

    ' With no board attached the device type is chosen in the window, and the panel follows it. A
    ' board of a type the list lacks, plugged in then, leaves no type chosen.
    <Fact>
    Public Sub DeviceTypeChosenWithoutBoard()
        Using host As New HostRun(0)
            host.Started()
            host.Plugin.Configure_event()
            Dim cfg As ConfigForm = HostRun.Config()
            ' The device list can be changed while no board is attached.
            Assert.True(cfg.cmbDevice.Enabled)
            Assert.Equal("PIC18F2550 Direct port mode", cfg.cmbDevice.Text)
            ' Index 3 of the list is device type 65. Its layout adds port E as row 4 and shows
            ' cell 39, the last of the 40 cells.
            cfg.cmbDevice.SelectedIndex = 3
            Assert.Equal(65, host.Plugin.DeviceType)
            Assert.Equal("Port E", host.Panel.lbRow4.Text)
            Assert.Equal("Port E", cfg.lbRow4.Text)
            Assert.True(PluginForm.aLEDs(39).Visible)
            Assert.True(HostRun.Field(39).Visible)
            HIDDLLInterface.Plug(99)
            host.Loops(3)
            Assert.Contains("UNKNOWN device!", host.Log)
            Assert.Equal(-1, cfg.cmbDevice.SelectedIndex)
            Assert.Equal("Line 4", cfg.lbRow4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WindowPositionsAreKept()
        ' HelpWindowPos is only read from the profile. Closing must write the configuration
        ' window's position and leave that key as it was.
        Using host As New HostRun(0, "[UCCNC_USBLED_config]" & vbLf & "HelpWindowPos=30,40" & vbLf)
            host.Started()
            host.Plugin.Configure_event()
            Assert.Equal(New Point(30, 40), ConfigForm.HelpWindowPos)
            HostRun.Config().Location = New Point(100, 120)
            HostRun.Config().btnClose.PerformClick()
            Assert.Contains("ConfigWindowPos=100,120", host.Profile())
            Assert.Contains("HelpWindowPos=30,40", host.Profile())
            ' Reopening puts the window back at the saved position.
            host.Plugin.Configure_event()
            Assert.Equal(New Point(100, 120), HostRun.Config().Location)
        End Using
    End Sub

    <Fact>
    Public Sub LedPickerSetsField()
        ' The test runs in its own process so that the host's Documentation folder is found beside
        ' the exe.
        InFolder.Run(
            Sub()
                Using host As New HostRun(0, PanelTests.Map33)
                    host.Started()
                    host.Plugin.Configure_event()
                    Dim ids() As String = Nothing
                    Dim selected As String = Nothing
                    ' The picker is modal, so its handler runs from a timer. It records the listed
                    ' LED IDs and the preselected row, then double-clicks the row for LED 25.
                    HostRun.WhenShown("Select UCCNC LED ID",
                        Sub(f)
                            Dim grid As DataGridView = CType(f, HelpLED).dgvLED
                            ids = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value.ToString()).ToArray()
                            selected = grid.CurrentRow.Cells(0).Value.ToString()
                            grid.CurrentCell = grid.Rows(Array.IndexOf(ids, "25")).Cells(0)
                            HostRun.Raise(grid, "OnDoubleClick", EventArgs.Empty)
                        End Sub)
                    ' Double-clicking the text box inside the field opens the picker.
                    HostRun.Raise(HostRun.Field(2).Controls.OfType(Of TextBox)().First(), "OnDoubleClick", EventArgs.Empty)
                    ' Forced stays False only if the double-click closed the picker by itself.
                    Assert.False(HostRun.Forced)
                    Assert.Equal({"0", "1", "2", "3", "4", "12", "25", "100"}, ids)
                    ' The preselected row is the field's current LED, which Map33 sets to 1.
                    Assert.Equal("1", selected)
                    Assert.Equal(25D, HostRun.Field(2).Value)
                    Assert.StartsWith("Pin 7 -> LED 25", Tip(host, 2))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsVersionAndClosesOnClick()
        Using host As New HostRun(0)
            host.Started()
            host.Plugin.Configure_event()
            Dim product As String = Nothing
            HostRun.WhenShown("About USB LED panel",
                Sub(f)
                    Dim about As About = CType(f, About)
                    product = about.lbProduct.Text
                    ' A click on the product label must close the About box itself, so Forced
                    ' stays False.
                    HostRun.Raise(about.lbProduct, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                End Sub)
            ' Clicking the info picture in the configuration window opens About.
            HostRun.Raise(HostRun.Config().pbInfo, "OnClick", EventArgs.Empty)
            Assert.False(HostRun.Forced)
            Assert.Equal("USB LED panel " & GetType(UCCNCplugin).Assembly.GetName().Version.ToString(), product)
        End Using
    End Sub

    ' The host's document names the LEDs; profile keys LEDDesc<n> only those it lacks.
    <Fact>
    Public Sub LedDescriptionsFromDocumentAndProfile()
        InFolder.Run(
            Sub()
                ' Row0 maps cells 2, 3 and 4 to LEDs 12, 7 and 4, and cell 5 to 0.
                Dim profile As String = "[UCCNC_USBLED_config]" & vbLf & "LEDDesc7=Probe|Touch probe input" & vbLf & "LEDDesc12=Ignored|Ignored" & vbLf &
                    "[UCCNC_USBLED_config_2550DPM]" & vbLf & "Row0=0,N,N,0,N,N,12,N,N,7,N,N,4,N,N,0,N,N,0,N,N,0,N,N" & vbLf
                Using host As New HostRun(0, profile)
                    ' LED 12 takes both lines from the document, and LEDDesc12 is not used. No
                    ' loops are needed because the tooltips are already set after start-up.
                    Assert.Equal("Pin 7 -> LED 12" & vbLf & "Cycle running" & vbLf & "A program is being run", Tip(host, 2))
                    ' LED 7 comes from LEDDesc7, split at the bar, with each part marked by an
                    ' asterisk.
                    Assert.Equal("Pin 6 -> LED 7" & vbLf & "* Probe" & vbLf & "* Touch probe input", Tip(host, 3))
                    ' LED 4 has a name and an empty second line.
                    Assert.Equal("Pin 5 -> LED 4" & vbLf & "Mist" & vbLf, Tip(host, 4))
                    ' LED 0 gives no LED number after the pin, only N/A and Not associated.
                    Assert.Equal("Pin 4" & vbLf & "(N/A)" & vbLf & "(Not associated)", Tip(host, 5))
                End Using
            End Sub)
    End Sub
End Class
