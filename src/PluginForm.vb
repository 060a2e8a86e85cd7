' Shows a grid of LED icons for a USB HID device and relays device events and user choices to the
' plugin object given to the constructor. Load calls USB_Init, restores the saved window position
' and builds the shared aLEDs grid from ctrRows and ctrCols. Closing takes two passes: the first
' close request is cancelled, and a worker thread waits for the plugin loop to stop, saves the
' position and closes again, after which FormClosed calls USB_Close. tmrHide hides the form
' shortly after activity when auto-hide is on. tmrI2C drives I2C tasks only after the device has
' answered the I2C start command.
Imports System.Threading
Imports Plugininterface.Entry
Public Class PluginForm
    Private UC As Plugininterface.Entry
    Private PluginMain As UCCNCplugin
    ''' <summary>
    ''' Stays False until Closeform has stopped the plugin loop, so FormClosing cancels every close
    ''' request that arrives earlier.
    ''' </summary>
    Private MustClose As Boolean = False

    ''' <summary>
    ''' One array for the whole class, indexed as row * ctrCols + column; each Load replaces it, and
    ''' rbFlash_CheckedChanged reaches it through the class name.
    ''' </summary>
    Public Shared aLEDs() As PictureBox


    Public Sub New(ByVal CallerPluginMain As UCCNCplugin)
        UC = CallerPluginMain.UC
        PluginMain = CallerPluginMain
        InitializeComponent()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' WinForms reads these parameters only when it creates the window handle, so the extra
            ' class style bit applies from creation on.
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    Private Sub PluginForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StartPosition As Point
        Dim myTextArr() As String
        Dim X0 As Integer = 54
        Dim Y0 As Integer = 10
        Dim X As Integer
        Dim Y As Integer
        Dim PicBox As PictureBox
        Dim RowCtr, ColCtr, IconIndex As Integer

        ' Closeform runs on a worker thread and calls Me.Close and reads Me.Location; with this
        ' check off, those cross-thread control calls do not throw.
        Control.CheckForIllegalCrossThreadCalls = False

        PluginMain.USB_Init(Me)
        tmrHide.Enabled = True
        tmrHide.Start()

        ' Setting both limits to the current size locks the form at its designer size.
        Me.MaximumSize = New Size(Me.Width, Me.Height)
        Me.MinimumSize = Me.MaximumSize


        ' The stored value has the form "X,Y", with "0,0" as the default. A value without a comma
        ' makes myTextArr(1) go out of range, and a non-numeric part makes Convert.ToInt32 throw.
        myTextArr = UC.Readkey("UCCNC_USBLED_config", "MainWindowPos", "0,0").Split(",")
        StartPosition = New Point(Convert.ToInt32(myTextArr(0)), Convert.ToInt32(myTextArr(1)))
        ' A saved top-left corner outside the primary screen's working area, for example one on a
        ' second monitor, is ignored, and the form keeps its default location.
        If Screen.PrimaryScreen.WorkingArea.Contains(StartPosition) Then
            Me.Location = StartPosition
        End If


        'Initializing LED icons
        ReDim aLEDs(PluginMain.ctrRows * PluginMain.ctrCols - 1)

        For RowCtr = 0 To PluginMain.ctrRows - 1
            For ColCtr = 0 To PluginMain.ctrCols - 1
                ' Icons sit on a 22 by 26 pixel pitch. For example, with ctrCols = 8, row 1 and
                ' column 2 give X = 54 + 44 = 98, Y = 10 + 26 = 36 and IconIndex 10.
                X = X0 + ColCtr * 22
                Y = Y0 + RowCtr * 26
                IconIndex = RowCtr * PluginMain.ctrCols + ColCtr
                PicBox = New PictureBox
                With PicBox
                    .Location = New Point(X, Y)
                    .Size = New Size(16, 16)
                    .Image = My.Resources.LEDOff
                    ' Every icon starts hidden and in the off image.
                    .Visible = False
                End With
                aLEDs(IconIndex) = PicBox
                Me.Controls.Add(PicBox)
            Next ColCtr
        Next RowCtr

        ' With no device attached, the last known device type is used so that SetDevice can still
        ' lay out the display.
        If PluginMain.USBConnected = False Then
            PluginMain.DeviceType = PluginMain.LastDevice
            PluginMain.SetDevice()
        End If

        cbAutoHide.Checked = PluginMain.HideMyForm

    End Sub

    Private Sub PluginForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If MustClose = False Then
            ' The close is cancelled here and repeated by Closeform on its own thread, so the UI
            ' thread is not blocked while it waits.
            e.Cancel = True
            Dim closeformthread As Threading.Thread
            closeformthread = New Threading.Thread(AddressOf Closeform)
            closeformthread.Start()
        End If

    End Sub

    Public Sub Closeform()
        Dim StartPosition As Point

        PluginMain.LoopStop = True
        ' Polls every 10 ms until the plugin reports that its loop has ended after LoopStop was
        ' set.
        Do While PluginMain.LoopWorking
            Thread.Sleep(10)
        Loop
        MustClose = True

        StartPosition = Me.Location
        ' Uses the same working-area test as Load, so a position that Load would reject is never
        ' written.
        If Screen.PrimaryScreen.WorkingArea.Contains(StartPosition) Then
            UC.Writekey("UCCNC_USBLED_config", "MainWindowPos", Me.Location.X.ToString & "," & Me.Location.Y.ToString)
        End If
        ' This raises FormClosing again, and because MustClose is now True the close goes ahead
        ' and FormClosed follows.
        Me.Close()

    End Sub

    Private Sub PluginForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        PluginMain.USB_Close()

    End Sub

    Public Sub OnPlugged(ByVal pHandle As Integer)

        ' And, unlike AndAlso, evaluates both ID queries; only a device matching both the vendor
        ' and product ID is reported.
        If ((HIDDLLInterface.hidGetVendorID(pHandle) = UCCNCplugin.VendorID) And (HIDDLLInterface.hidGetProductID(pHandle) = UCCNCplugin.ProductID)) Then
            tmrHide.Enabled = True
            tmrHide.Start()
            Me.Show()
            TextBox1.AppendText("Device connected" & vbNewLine)
            PluginMain.USBConnected = True
        End If
    End Sub
    Public Sub OnUnplugged(ByVal pHandle As Integer)

        If ((HIDDLLInterface.hidGetVendorID(pHandle) = UCCNCplugin.VendorID) And (HIDDLLInterface.hidGetProductID(pHandle) = UCCNCplugin.ProductID)) Then
            ' Turns off read notification for the handle found by the plugin's vendor and product
            ' IDs before the device state is reset.
            HIDDLLInterface.hidSetReadNotify(HIDDLLInterface.hidGetHandle(UCCNCplugin.VendorID, UCCNCplugin.ProductID), False)
            tmrHide.Enabled = True
            tmrHide.Start()
            Me.Show()
            TextBox1.AppendText("Device disconnected" & vbNewLine)
            PluginMain.USBConnected = False
            PluginMain.SetDevice()
        End If
    End Sub
    Public Sub OnChanged()

        PluginMain.OnChanged()

    End Sub
    Public Sub OnRead(ByVal pHandle As Integer)

        ' hidRead fills BufferIn from element 0. Element 1 holds the report command, and the later
        ' elements hold its data.
        If (HIDDLLInterface.hidRead(pHandle, UCCNCplugin.BufferIn(0))) Then

            Select Case UCCNCplugin.BufferIn(1)
                Case &H83 'Basic configuration data
                    tmrHide.Enabled = True
                    tmrHide.Start()
                    Me.Show()

                    ' Element 2 of a &H83 report carries the device type code; SetDevice then
                    ' rebuilds the display for it.
                    PluginMain.DeviceType = UCCNCplugin.BufferIn(2)
                    Select Case PluginMain.DeviceType
                        Case 33
                            TextBox1.AppendText("PIC18F2550 Direct port mode" & vbNewLine)
                        Case 34
                            TextBox1.AppendText("PIC18F2550 Matrix mode" & vbNewLine)
                        Case 35
                            TextBox1.AppendText("PIC18F2550 Direct port mode + I2C" & vbNewLine)
                        Case 65
                            TextBox1.AppendText("PIC18F4550 Direct port mode" & vbNewLine)
                        Case Else
                            TextBox1.AppendText("UNKNOWN device!" & vbNewLine)
                    End Select
                    PluginMain.SetDevice()

                    ' Sending &HBF with bI2CInit set means the &HBF reply starts the I2C timer and
                    ' the discovery task, and does so only once.
                    If (PluginMain.bI2CEnabled = True) Then
                        'Initialize I2C
                        PluginMain.bI2CInit = True
                        UCCNCplugin.BufferOut(1) = &HBF
                        PluginMain.WriteI2CHIDData()
                    End If
                Case &HA0 'I2C scan data
                    ' The address in element 2 is offset by 32, so address 35 marks
                    ' aMCPPresent(3). A nonzero element 3 means a device answered at that address.
                    UCCNCplugin.aMCPPresent(UCCNCplugin.BufferIn(2) - 32) = (UCCNCplugin.BufferIn(3) <> 0)
                    PluginMain.bI2CReady = True
                Case &HB6 'I2C GPIOA result
                    ' A zero status in element 2 logs the GPIOA value only when it is nonzero; a
                    ' nonzero status is logged after an asterisk.
                    If (UCCNCplugin.BufferIn(2) = 0) Then
                        If (UCCNCplugin.BufferIn(3) <> 0) Then
                            TextBox1.AppendText("GPIOA: " & UCCNCplugin.BufferIn(3).ToString & vbNewLine)
                        End If
                    Else
                        TextBox1.AppendText("GPIOA: * " & UCCNCplugin.BufferIn(2).ToString & vbNewLine)
                    End If

                    PluginMain.bI2CReady = True
                ' Setting bI2CReady lets tmrI2C send the next request.
                Case &HBF  'I2C Start OK
                    PluginMain.bI2CReady = True
                    ' bI2CInit is set only in the &H83 branch, so the timer and the discovery task
                    ' start once per configuration report.
                    If (PluginMain.bI2CInit = True) Then
                        PluginMain.bI2CInit = False
                        tmrI2C.Enabled = True
                        tmrI2C.Start()

                        PluginMain.SetI2CTask(UCCNCplugin.I2CTask_Discovery)

                    End If
                Case Else
                    tmrHide.Enabled = True
                    tmrHide.Start()
                    Me.Show()
                    ' An unrecognised command is shown with its decimal value.
                    TextBox1.AppendText("?HID: " & UCCNCplugin.BufferIn(1).ToString & vbNewLine)
            End Select
        Else
            tmrHide.Enabled = True
            tmrHide.Start()
            Me.Show()
            TextBox1.AppendText("- OnRead ???." & vbNewLine)
        End If
    End Sub

    ''' <summary>
    ''' Row captions depend on the device type: port letters for direct-port devices and line
    ''' numbers for matrix or unknown types. The LED descriptions are refreshed afterwards.
    ''' </summary>
    Public Sub SetLEDs()
        Select Case PluginMain.DeviceType
            Case 33, 35
                lbRow0.Text = "Port A"
                lbRow1.Text = "Port B"
                lbRow2.Text = "Port C"
                lbRow3.Text = ""
                lbRow4.Text = ""
            Case 34
                lbRow0.Text = "Line 0"
                lbRow1.Text = "Line 1"
                lbRow2.Text = "Line 2"
                lbRow3.Text = "Line 3"
                lbRow4.Text = "Line 4"
            Case 65, 67
                lbRow0.Text = "Port A"
                lbRow1.Text = "Port B"
                lbRow2.Text = "Port C"
                lbRow3.Text = "Port D"
                lbRow4.Text = "Port E"
            Case Else
                lbRow0.Text = "Line 0"
                lbRow1.Text = "Line 1"
                lbRow2.Text = "Line 2"
                lbRow3.Text = "Line 3"
                lbRow4.Text = "Line 4"
        End Select
        PluginMain.SetAllLEDDescriptions()
    End Sub

    Private Sub tmrHide_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrHide.Tick

        ' Stopping on the first tick makes the timer one-shot; each caller restarts it to begin
        ' the delay again.
        tmrHide.Stop()
        tmrHide.Enabled = False

        If PluginMain.HideMyForm Then
            Me.Hide()
        End If
    End Sub

    Private Sub rbAllOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAllOn.CheckedChanged
        If rbAllOn.Checked Then
            ' LEDMode codes are 1 for all on, 2 for all off, 3 for flash and 0 for normal.
            PluginMain.LEDMode = 1
            PluginMain.AllLEDsON()
        End If
    End Sub

    Private Sub rbAllOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAllOff.CheckedChanged
        If rbAllOff.Checked Then
            PluginMain.LEDMode = 2
            PluginMain.AllLEDsOFF()
        End If
    End Sub

    Private Sub rbFlash_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFlash.CheckedChanged
        If rbFlash.Checked Then
            Dim FirstFound As Boolean = True
            Dim RowCtr, ColCtr, IconIndex As Integer

            PluginMain.LEDMode = 3
            ' Spins without sleeping until UpdatingLEDs clears, then holds the flag while it
            ' changes icons and aState.
            Do While PluginMain.UpdatingLEDs
                'Wait for flag to clear
            Loop
            PluginMain.UpdatingLEDs = True
            For RowCtr = 0 To PluginMain.ctrRows - 1
                For ColCtr = 0 To PluginMain.ctrCols - 1
                    IconIndex = RowCtr * PluginMain.ctrCols + ColCtr
                    ' Only icons whose aBit entry is set are touched: the first is lit and the
                    ' rest are turned off. For example, with bits 3, 5 and 9 set, icon 3 goes on
                    ' and icons 5 and 9 go off.
                    If UCCNCplugin.aBit(IconIndex) Then
                        If FirstFound Then
                            PluginForm.aLEDs(IconIndex).Image = My.Resources.LEDOn
                            UCCNCplugin.aState(IconIndex) = True
                            FirstFound = False
                        Else
                            PluginForm.aLEDs(IconIndex).Image = My.Resources.LEDOff
                            UCCNCplugin.aState(IconIndex) = False
                        End If
                    End If
                Next ColCtr
            Next RowCtr
            PluginMain.UpdatingLEDs = False
        End If
    End Sub

    Private Sub rbNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNormal.CheckedChanged
        ' Normal mode is selected only while the mode group box is enabled.
        If (gbLEDMode.Enabled = True) And rbNormal.Checked Then
            PluginMain.LEDMode = 0
        End If
    End Sub

    Private Sub btnHide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHide.Click
        Me.Hide()
    End Sub

    Private Sub btnConfig_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConfig.Click
        PluginMain.Configure_event()
    End Sub

    Private Sub cbAutoHide_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbAutoHide.CheckedChanged
        PluginMain.HideMyForm = cbAutoHide.Checked
        ' Turning auto-hide on starts the delay at once, so the form hides without waiting for new
        ' device activity.
        If (cbAutoHide.Checked = True) Then
            tmrHide.Enabled = True
            tmrHide.Start()
        End If
    End Sub

    Private Sub tmrI2C_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrI2C.Tick
        ' Acts only when both the task flag and the I2C ready flag are set. With no task pending
        ' and the LCD enabled, it sends &HB6, whose reply sets bI2CReady again in OnRead.
        If ((PluginMain.I2CTaskReady = True) AndAlso (PluginMain.bI2CReady = True)) Then
            If (PluginMain.I2CTask <> UCCNCplugin.I2CTask_None) Then
                PluginMain.I2CTasks()
            Else
                If (PluginMain.bLCDEnabled = True) Then
                    UCCNCplugin.BufferOut(1) = &HB6
                    PluginMain.WriteI2CHIDData()
                End If
            End If
        End If
    End Sub

End Class
