Imports System.IO
Imports System.Net

Public Class UCCNCplugin

#Region "Variables"
    Public UC As Plugininterface.Entry  'UCCNC interface
    Public LoopStop As Boolean 'Stop the loop
    Public LoopWorking As Boolean   'Is the loop working

    Private FirstRun As Boolean = True  'Some precautions for the first run

    Private MyForm As PluginForm    'USBForm form
    Private MyCForm As ConfigForm   'Config form

    Public bInConfig As Boolean = False  'Config form is opened, suppress global updates
    Public USBConnected As Boolean = False  'Device is connected

#Region "LED Mode configuration for the device"
    ' 0:    SET mode, code changes to whole byte, that will be set on the train.
    ' 1:    DIRECT mode, code changes directly the complete byte on the train
    ' 2:    ONEBIT mode, the code sets or clears 1-1 bit on the train
    ' 3:    MYBIT mode, LEDs will be switched one by one, when they are asserted
    ' 4:    SHOW mode, all LEDs will be switched off, then SET mode follows
    ' 5:    SHOW LEDs CONNECTION mode, all LEDs will be switched on for a while
    Public LEDMode As Integer = 5   'Mode that is for the USB communication
#End Region

    Public FullInvert As Boolean = False    'Full invert after send
    Public LastDevice As Integer = 0    'Last device code
    Public HideMyForm As Boolean = False    'Is form hidden?

#Region "Actual LED matrix parameters"
    Public ctrRows As Integer = 5   'Number of LED rows
    Public ctrCols As Integer = 8   'Number of LED columns

    Public Shared aBit() As Boolean      'Display this ID
    Public Shared aState() As Boolean    'Display this state (in MYBIT mode)
    Public Shared aUCLED() As Integer    'UCCNC LED number
    Public Shared aUCInvert() As Byte    'Invert byte for rows
    Public Shared aUCFlash() As Byte    'Flash byte for rows
    Public Shared aUCPin() As Byte    'Physical device pin value
#End Region

    Public DeviceType As Integer = 0    'DeviceType code
    Public sDeviceType As String = ""   'DeviceType name

    Public UpdatingLEDs As Boolean = False  'LED images are being updated
    Public OutputEnabled As Boolean = False 'Output to the device is enabled

    Private iSzamlalo As Integer = 0    'Counter for MYBIT mode
    Private StartupCnt As Integer = 50  'Counter for the SHOW modes
    Private FlashCnt As Integer = 0     'Counter for flashing
    Private FlashState As Boolean = False   'Flash state

#Region "I2C stuffs"
    Public Shared aiDeviceType() As Integer = {33, 34, 35, 65, 67} '2550DPM, 2550MTX, 2550DPMI, 4550DPM, 4550DPMI
    Public Shared asDeviceType() As String = {"2550DPM", "2550MTX", "2550DPMI", "4550DPM", "4550DPMI"}
    Public Shared asDeviceName() As String = {"PIC18F2550 Direct port mode", "PIC18F2550 Matrix mode", "PIC18F2550 Direct port mode + I2C", "PIC18F4550 Direct port mode", "PIC18F4550 Direct port mode + I2C"}

    Public bI2CEnabled As Boolean = False   'Device is able to handle I2C communication
    Public bI2CInit As Boolean = False      'I2C initialisation is needed

    Public bI2CReady As Boolean = False     'I2C is ready to go
    Public bLCDEnabled As Boolean = False   'Is the LCD enabled

    Public Shared aMCPPresent(7) As Boolean 'Is the mcp23017 present? index0:$20,1:$21,..., 7:$27
    Public Shared aMCPMode(7) As Byte       'What's the mode on the Flash memory of the mcp23017?

    Public I2CTask As Integer = I2CTask_None    'What's the I2C task
    Public Const I2CTask_None As Integer = 0    'No task
    Public Const I2CTask_Discovery As Integer = 1   'Discovery the I2C network
    Public Const I2CTask_LCDInit As Integer = 2     'Initialiaze I2C slaves
    Public Const I2CTask_GetKey As Integer = 3      'Get the key presses of I2Ckeyboards

    Public I2CSubTask As Integer = 0    'What's the I2C subtask?
    Public I2CTaskReady As Boolean = True   'Is the IOC parser ready for a new task?

    Public iLastAD As Integer = 0
#End Region

#End Region

    Public Sub New()
    End Sub

    Public Sub Init_event(ByVal UC As Plugininterface.Entry)
        Me.UC = UC

        MyForm = New PluginForm(Me)

        OutputEnabled = False

        ReDim aBit(ctrRows * ctrCols - 1)
        ReDim aState(ctrRows * ctrCols - 1)
        ReDim aUCLED(ctrRows * ctrCols - 1)
        ' aUCInvert and aUCFlash get ctrRows + 1 elements; only 0..ctrRows-1 are used, one byte
        ' per row.
        ReDim aUCInvert(ctrRows)
        ReDim aUCFlash(ctrRows)
        ReDim aUCPin(ctrRows * ctrCols - 1)
        For ir As Integer = 0 To ctrRows - 1
            For ic As Integer = 0 To ctrCols - 1
                Dim ii As Integer = ir * ctrCols + ic
                aBit(ii) = False    'No bit
                aState(ii) = False  'Bit off
                aUCLED(ii) = 0  'No UCCNC LED
                aUCPin(ii) = 0  'No PIC pin
            Next
            aUCInvert(ir) = 0   'No bit is inverted
            aUCFlash(ir) = 0    'No flashing bit
        Next

        LastDevice = Convert.ToInt32(UC.Readkey("UCCNC_USBLED_config", "LastDevice", "33")) 'Read old device code
        HideMyForm = Convert.ToBoolean(UC.Readkey("UCCNC_USBLED_config", "AutoHide", "False")) 'Read hide option of form

        LoadLEDsFromDoc()
    End Sub

    Public Function Getproperties_event(ByVal Properties As Plugininterface.Entry.Pluginproperties) As Plugininterface.Entry.Pluginproperties
        Properties.author = "John Sample"
        Properties.pluginname = "USB LED panel"
        Properties.pluginversion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        Return Properties
    End Function

    Public Sub Configure_event()
        'Opens up the settings page for the plugin in UCCNC.
        If MyForm.IsDisposed Then
            MsgBox("Plugin is not turned on. You must turn on plugin before configuring it.", MsgBoxStyle.Critical, "Configure error")
        ElseIf Not bInConfig Then
            MyCForm = New ConfigForm(Me)
            MyCForm.Show()
        End If
    End Sub

    Public Sub Startup_event()
        'Startup. Plugins_callstartup must be enabled
        If MyForm.IsDisposed Then
            MyForm = New PluginForm(Me)
        End If
        MyForm.Show()
    End Sub

    Public Sub Showup_event()
        'Startup is already called, show up option
        If MyForm.IsDisposed Then
            MyForm = New PluginForm(Me)
        End If
        MyForm.Show()
        MyForm.BringToFront()
    End Sub

    Public Sub Shutdown_event()
        'Shutdown is called.
        Try
            ' Turns on Plugins_callstartup for this DLL so Startup_event is called on the next
            ' launch. Any error during shutdown is swallowed.
            Dim CallStartup As Boolean = Convert.ToBoolean(UC.Readkey("Plugins_callstartup", "UCCNC_USBLED.dll", "False"))
            If Not CallStartup Then
                UC.Writekey("Plugins_callstartup", "UCCNC_USBLED.dll", "True")
            End If
            ' Read back as LastDevice in Init_event, with 33 as the default when the key is
            ' missing.
            UC.Writekey("UCCNC_USBLED_config", "LastDevice", DeviceType)    'DeviceCode store
            UC.Writekey("UCCNC_USBLED_config", "AutoHide", HideMyForm)  'HideMyForm option store

            MyForm.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Loop_event()
        'This part gets looped as often as it can, nothing says it will be as often a 1 kHz or
        'as sesonal as 50 Hz. It dependens entirely on computer load.
        If LoopStop Then Exit Sub
        ' LoopWorking is True while a pass runs and is cleared on every exit, so SetDevice can
        ' wait for the pass to end. A LoopStop exit returns before it is set.
        LoopWorking = True

        If MyForm Is Nothing Or MyForm.IsDisposed Then
            LoopWorking = False
            Exit Sub
        End If

        If FirstRun Then
            FirstRun = False
        End If

        If Not OutputEnabled Then
            LoopWorking = False
            Exit Sub
        End If

        'My variables
        Dim moveok As Boolean   'For MYBIT mode internal usage
        Dim oldii2 As Integer   'For MYBIT mode internal usage
        Dim oldii3 As Integer   'For MYBIT mode internal usage
        Dim ii As Integer = 0   'Global bitmask
        Dim i As Integer = 0    'Bitmask row value
        Dim bTempState As Boolean   ' Temporary assertion storage
        Dim bitfield As Byte
        moveok = False
        oldii2 = -1
        oldii3 = -1
        bitfield = 1

        Try
            ' SendCoordsToLCD fills and sends BufferOut(1..12) itself. It must run before the
            ' reset below, which then reuses bytes 2..6 for LED data.
            SendCoordsToLCD()

            ' FlashCnt counts loop calls, not time, so FlashState flips every 4 calls and the
            ' blink rate follows the loop rate. A flashing LED is forced off for 4 calls, then
            ' shown for 4.
            FlashCnt += 1
            If FlashCnt >= 4 Then
                FlashCnt = 0
                FlashState = Not FlashState
            End If

            ' Row bytes are rebuilt from zero on each call, because the modes below only add bits
            ' or assign them.
            BufferOut(2) = 0    'Reset OutputBytes
            BufferOut(3) = 0    'Reset OutputBytes
            BufferOut(4) = 0    'Reset OutputBytes
            BufferOut(5) = 0    'Reset OutputBytes
            BufferOut(6) = 0    'Reset OutputBytes
            Select Case LEDMode
                Case 0  ' SET mode
                    For ir As Integer = 0 To ctrRows - 1    'Read out the assertions
                        For ic As Integer = 0 To ctrCols - 1
                            ii = ir * ctrCols + ic
                            ' Column 0 is the most significant bit: ic = 0 gives 128 and ic = 7
                            ' gives 1. Row ir goes to BufferOut(2 + ir), so rows 0..4 fill bytes
                            ' 2..6.
                            i = 2 ^ (ctrCols - 1 - ic)
                            If aBit(ii) And aUCLED(ii) <> 0 Then
                                If UC.GetLED(aUCLED(ii)) Then BufferOut(2 + ir) += i
                            End If
                        Next
                        BufferOut(2 + ir) = BufferOut(2 + ir) Xor aUCInvert(ir) 'If some bits are inverted, will be.
                        ' When FlashState is on, (b Xor flash) And b clears the flashing bits that
                        ' are lit and keeps the rest. For example, b = &HC0 and flash = &H40 give
                        ' &H80. This runs after the invert, so an inverted flashing LED alternates
                        ' between its inverted state and off.
                        If FlashState Then BufferOut(2 + ir) = (BufferOut(2 + ir) Xor aUCFlash(ir)) And BufferOut(2 + ir)   'If some bits starts to flash, flash
                    Next

                    If MyForm.Visible And Not UpdatingLEDs Then  'If the form is up and nobody messes with it
                        'Display on MyForm
                        UpdatingLEDs = True
                        For ir As Integer = 0 To ctrRows - 1
                            For ic As Integer = 0 To ctrCols - 1
                                ii = ir * ctrCols + ic
                                i = 2 ^ (ctrCols - 1 - ic)
                                If aBit(ii) Then
                                    bTempState = (BufferOut(2 + ir) And i) <> 0
                                    If aState(ii) <> bTempState Then
                                        aState(ii) = bTempState
                                        If bTempState Then
                                            PluginForm.aLEDs(ii).Image = My.Resources.LEDOn
                                        Else
                                            PluginForm.aLEDs(ii).Image = My.Resources.LEDOff
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        UpdatingLEDs = False
                    End If

                    ' FullInvert is applied after the form update, so the on-screen LEDs never
                    ' show it; only the bytes sent to the device flip.
                    If FullInvert Then
                        BufferOut(2) = BufferOut(2) Xor 255
                        BufferOut(3) = BufferOut(3) Xor 255
                        BufferOut(4) = BufferOut(4) Xor 255
                        BufferOut(5) = BufferOut(5) Xor 255
                        BufferOut(6) = BufferOut(6) Xor 255
                    End If

                Case 1  ' DIRECT mode

                Case 2  ' ONEBIT mode

                Case 3  ' MYBIT mode
                    ' Every 5th call, the single lit LED moves to the next enabled cell in
                    ' row-major order. After the last enabled cell it wraps to the first one
                    ' (oldii3). If nothing is lit yet, the wrap branch lights the first cell.
                    iSzamlalo += 1
                    If iSzamlalo >= 5 Then
                        iSzamlalo = 0
                        For ir As Integer = 0 To ctrRows - 1    'Moving on LEDs in a row
                            For ic As Integer = 0 To ctrCols - 1
                                ii = ir * ctrCols + ic
                                If aBit(ii) And Not moveok Then

                                    If oldii2 >= 0 Then
                                        If aState(oldii2) Then
                                            moveok = True
                                            aState(ii) = True
                                            aState(oldii2) = False
                                            PluginForm.aLEDs(ii).Image = My.Resources.LEDOn
                                            PluginForm.aLEDs(oldii2).Image = My.Resources.LEDOff
                                        End If
                                    Else
                                        oldii3 = ii
                                    End If
                                    oldii2 = ii
                                End If
                            Next
                        Next
                        If Not moveok And oldii3 >= 0 Then
                            aState(oldii3) = True
                            aState(oldii2) = False
                            PluginForm.aLEDs(oldii3).Image = My.Resources.LEDOn
                            PluginForm.aLEDs(oldii2).Image = My.Resources.LEDOff
                        End If
                    End If

                    For ir As Integer = 0 To ctrRows - 1    ' Invert, if needed
                        For ic As Integer = 0 To ctrCols - 1
                            ii = ir * ctrCols + ic
                            If aBit(ii) And aState(ii) Then
                                BufferOut(2 + ir) = 2 ^ (ctrCols - 1 - ic)
                            End If
                        Next
                    Next

                    If FullInvert Then
                        BufferOut(2) = BufferOut(2) Xor 255
                        BufferOut(3) = BufferOut(3) Xor 255
                        BufferOut(4) = BufferOut(4) Xor 255
                        BufferOut(5) = BufferOut(5) Xor 255
                        BufferOut(6) = BufferOut(6) Xor 255
                    End If

                Case 4  ' SHOW mode
                    ' StartupCnt starts at 50. Mode 5 lights every LED at 50 and counts down to
                    ' 10, then hands over to mode 4. Mode 4 clears them at 10, counts down to 0,
                    ' then enters SET mode and unlocks the form controls. That gives 40 calls all
                    ' on and 10 calls all off.
                    If StartupCnt = 10 Then AllLEDsOFF()
                    StartupCnt -= 1
                    If StartupCnt = 0 Then
                        LEDMode = 0
                        MyForm.gbLEDMode.Enabled = True
                        MyForm.cbAutoHide.Enabled = True
                        MyForm.btnConfig.Enabled = True
                        MyForm.btnHide.Enabled = True
                    End If

                Case 5  ' SHOW LEDs CONNECTION mode
                    If StartupCnt = 50 Then AllLEDsON()
                    StartupCnt -= 1
                    If StartupCnt = 10 Then LEDMode = 4

            End Select

            If USBConnected Then    'Write stuffs
                Select Case DeviceType
                    Case 33, 35, 65 'PIC18F2550 Direct mode, PIC18F2550 Direct mode I2C, PIC18F4550 Direct mode
                        Select Case LEDMode
                            Case 0, 3
                                BufferOut(1) = 128  'DeviceCode for PIC18Fx550
                                WriteHIDData()
                            Case 1, 5
                                If FullInvert Then
                                    BufferOut(1) = 130 'DeviceCode for PIC18Fx550
                                Else
                                    BufferOut(1) = 129 'DeviceCode for PIC18Fx550
                                End If
                                WriteHIDData()
                            ' For the same FullInvert setting, mode 4 sends the opposite code to
                            ' mode 5: 130 instead of 129 when FullInvert is off. USB_Close makes
                            ' the same choice as mode 4, and so does All OFF (mode 2).
                            Case 2, 4
                                If FullInvert Then
                                    BufferOut(1) = 129 'DeviceCode for PIC18Fx550
                                Else
                                    BufferOut(1) = 130 'DeviceCode for PIC18Fx550
                                End If
                                WriteHIDData()

                        End Select
                End Select
            End If

        Catch exh As Exception
            ' An exception in a pass only adds "." to the log; LoopWorking is still cleared below.
            MyForm.TextBox1.AppendText(".")
        End Try

        LoopWorking = False
    End Sub

    Public Sub Buttonpress_event(ByVal ButtonNumber As Integer, ByVal OnScreen As Boolean)
        If OnScreen Then
            Select Case ButtonNumber
                Case 128

            End Select
        End If
    End Sub

    Public Sub AllLEDsON()
        ' Spins until any form update has finished, then claims the flag. Only aState and the
        ' images change here, not BufferOut.
        Do While UpdatingLEDs : Loop
        UpdatingLEDs = True
        For ir As Integer = 0 To ctrRows - 1
            For ic As Integer = 0 To ctrCols - 1
                Dim ii As Integer = ir * ctrCols + ic
                If aBit(ii) Then
                    PluginForm.aLEDs(ii).Image = My.Resources.LEDOn
                    aState(ii) = True
                End If
            Next
        Next
        UpdatingLEDs = False
    End Sub
    Public Sub AllLEDsOFF()
        Do While UpdatingLEDs : Loop
        UpdatingLEDs = True
        For ir As Integer = 0 To ctrRows - 1
            For ic As Integer = 0 To ctrCols - 1
                Dim ii As Integer = ir * ctrCols + ic
                If aBit(ii) Then
                    PluginForm.aLEDs(ii).Image = My.Resources.LEDOff
                    aState(ii) = False
                End If
            Next
        Next
        UpdatingLEDs = False
    End Sub

    'LEDs_by_number.htm related stuffs
    Public Shared MaxLED As Integer = 499
    Public Shared aLEDDescription() As String

    Private Sub LoadLEDsFromDoc()
        'Read LEDs_by_number.htm
        Dim stlfd As StreamReader
        Dim sHTMLCode As String
        Dim iStartNum As Integer
        Dim iEndNum As Integer
        Dim sTDText As String
        Dim sLEDDesc As String
        Dim sSplit As String()
        Dim iLEDNum As Integer
        Dim fd As WebRequest
        Dim resp As WebResponse
        Dim i As Integer
        Dim sTemp As String
        Dim MyWait As Wait = New Wait()
        MyWait.Show()
        MyWait.BringToFront()

        ' Every entry starts as "|", so Split("|") in GetLEDDescription always yields two parts.
        ' An entry still equal to "|" means no description was found. MaxLED = 499 gives indices
        ' 0..499.
        ReDim aLEDDescription(MaxLED)
        For i = 0 To MaxLED
            aLEDDescription(i) = "|"
        Next i

        sHTMLCode = ""
        sTemp = Application.StartupPath & "\Documentation\LEDs_by_number.htm"
        ' Without the file, no entry comes from the document; the profile's and entry 0 still do.
        If My.Computer.FileSystem.FileExists(sTemp) Then
            ' WebRequest.Create on a local path gives a file request, so this reads the local file.
            fd = WebRequest.Create(sTemp)
            resp = fd.GetResponse()
            stlfd = New StreamReader(resp.GetResponseStream())
            sHTMLCode = stlfd.ReadToEnd
            stlfd.Close()
        End If

        ' Only the first table in the page is parsed.
        iStartNum = InStr(sHTMLCode.ToLower, "<table")
        iEndNum = InStr(sHTMLCode.ToLower, "</table>")
        If iStartNum = 0 Or iEndNum = 0 Then
            sHTMLCode = ""
        Else
            sHTMLCode = Mid(sHTMLCode, iStartNum, iEndNum - iStartNum + 8)
        End If

        Do Until sHTMLCode = ""
            iStartNum = InStr(sHTMLCode.ToLower, "<tr")
            iEndNum = InStr(sHTMLCode.ToLower, "</tr>")
            If iStartNum = 0 Or iEndNum = 0 Then
                sHTMLCode = ""
            Else
                sTDText = Mid(sHTMLCode, iStartNum, iEndNum - iStartNum + 5)
                sHTMLCode = Mid(sHTMLCode, iEndNum + 5)
                Do While InStr(sTDText, "  ") <> 0
                    sTDText = sTDText.Replace("  ", " ")
                Loop
                sTDText = sTDText.Replace(Chr(13), "")
                sTDText = sTDText.Replace(Chr(10), "")
                sTDText = sTDText.Replace(Chr(9), "")
                sTDText = sTDText.Replace("> <", "><")
                sTDText = sTDText.Replace("&nbsp;", " ")
                ' An empty cell "<td></td>" becomes "<td> </td>". Without the space, the
                ' tag-stripping loop below would also remove the closing tag, leave no "<", and
                ' pass a length of -1 to Left.
                iStartNum = InStr(sTDText.ToLower, "></td")
                Do Until iStartNum = 0
                    sTDText = Left(sTDText, iStartNum) & " " & Mid(sTDText, iStartNum + 1)
                    iStartNum = InStr(sTDText.ToLower, "></td")
                Loop

                sLEDDesc = ""
                iStartNum = InStr(sTDText.ToLower, "<td")
                iEndNum = InStr(sTDText.ToLower, "</td>")
                Do While iStartNum <> 0
                    sTemp = Mid(sTDText, iStartNum, iEndNum - iStartNum + 5)
                    sTDText = Mid(sTDText, iEndNum + 5)
                    ' Leading tags are removed one by one, and the cell text ends at the next "<",
                    ' so inline markup inside a cell cuts the text there.
                    Do While Left(sTemp, 1) = "<"
                        sTemp = Mid(sTemp, InStr(sTemp, ">") + 1)
                    Loop
                    sLEDDesc += IIf(sLEDDesc = "", "", "|") + Left(sTemp, InStr(sTemp, "<") - 1)

                    iStartNum = InStr(sTDText.ToLower, "<td")
                    iEndNum = InStr(sTDText.ToLower, "</td>")
                Loop

                sSplit = sLEDDesc.Split("|")
                ' Only rows whose first cell is numeric are kept, which skips header rows. Such a
                ' row needs at least three cells and a number from 0 to MaxLED; the second and
                ' third cells are stored as "text|text".
                If IsNumeric(sSplit(0)) Then
                    sSplit(1) = Trim(sSplit(1))
                    sSplit(2) = Trim(sSplit(2))
                    aLEDDescription(Convert.ToInt32(sSplit(0))) = sSplit(1) & "|" & sSplit(2)
                End If
            End If
        Loop

        For iLEDNum = 0 To MaxLED
            If aLEDDescription(iLEDNum) = "|" Then
                ' LEDs missing from the document fall back to config key LEDDesc<n>, in the same
                ' "a|b" form. Both parts get a "* " prefix, which sets them apart from document
                ' text.
                sLEDDesc = UC.Readkey("UCCNC_USBLED_config", "LEDDesc" & iLEDNum.ToString, "")
                If sLEDDesc <> "" Then aLEDDescription(iLEDNum) = "* " & sLEDDesc.Replace("|", "|* ")
            End If
        Next
        ' Set after the document and config are read, so the unmapped value aUCLED = 0 always
        ' shows this text.
        aLEDDescription(0) = "(N/A)|(Not associated)"

        MyWait.Close()
        MyWait.Dispose()
    End Sub

    Public Sub SetAllLEDDescriptions()
        For ir As Integer = 0 To ctrRows - 1
            For ic As Integer = 0 To ctrCols - 1
                Dim ig As Integer = ir * ctrCols + ic
                PluginForm.aLEDs(ig).Visible = aBit(ig)
                If aBit(ig) Then
                    MyForm.ttLED.SetToolTip(PluginForm.aLEDs(ig), GetLEDDescription(ig))
                Else
                    MyForm.ttLED.SetToolTip(PluginForm.aLEDs(ig), "")
                End If
            Next
        Next
    End Sub
    Public Sub SetLEDDescription(ByVal ID As Integer)
        PluginForm.aLEDs(ID).Visible = aBit(ID)
        If aBit(ID) Then
            MyForm.ttLED.SetToolTip(PluginForm.aLEDs(ID), GetLEDDescription(ID))
        Else
            MyForm.ttLED.SetToolTip(PluginForm.aLEDs(ID), "")
        End If
    End Sub

    Function GetLEDDescription(ByVal iLED As Integer) As String
        GetLEDDescription = ""
        If aBit(iLED) Then
            Dim sSplit() As String = aLEDDescription(aUCLED(iLED)).Split("|")
            ' For example, pin 7 mapped to LED 12 gives "Pin 7 -> LED 12", then both description
            ' parts on separate lines. The " -> LED" part is left out for an unmapped cell.
            GetLEDDescription = "Pin " & aUCPin(iLED).ToString & IIf(aUCLED(iLED) <> 0, " -> LED " & aUCLED(iLED).ToString, "") & vbCrLf & sSplit(0) & vbCrLf & sSplit(1)
        End If
    End Function

    Public Sub SetDevice()
        ' Clear OutputEnabled, then wait for any image update and for the running loop pass to
        ' finish. A pass that starts later returns early while the tables below are rebuilt, and
        ' output is enabled again only at the end.
        OutputEnabled = False
        Do While UpdatingLEDs : Loop
        Do While LoopWorking : Loop
        bI2CEnabled = False
        bI2CInit = False
        bI2CReady = True
        bLCDEnabled = False
        I2CTask = I2CTask_None
        I2CTaskReady = True
        MyForm.tmrI2C.Enabled = False
        MyForm.tmrI2C.Stop()
        ' 0 To 39 covers the whole grid, ctrRows * ctrCols - 1, and must change if those sizes
        ' change.
        For ig As Integer = 0 To 39
            aBit(ig) = False
        Next
        ' aBit marks which grid cells exist on each device type. Cells left False are hidden on
        ' the form and skipped when building output.
        Select Case DeviceType
            Case 33
                aBit(2) = True
                aBit(3) = True
                aBit(4) = True
                aBit(5) = True
                aBit(6) = True
                aBit(7) = True
                aBit(8) = True
                aBit(9) = True
                aBit(10) = True
                aBit(11) = True
                aBit(12) = True
                aBit(13) = True
                aBit(14) = True
                aBit(15) = True

                aBit(17) = True

                aBit(21) = True
                aBit(22) = True
                aBit(23) = True
            Case 34
                aBit(0) = True
                aBit(1) = True
                aBit(2) = True
                aBit(3) = True
                aBit(4) = True
                aBit(5) = True
                aBit(6) = True
                aBit(7) = True
                aBit(8) = True
                aBit(9) = True
                aBit(10) = True
                aBit(11) = True
                aBit(12) = True
                aBit(13) = True
                aBit(14) = True
                aBit(15) = True

                aBit(16) = True
                aBit(17) = True
                aBit(18) = True
                aBit(19) = True
                aBit(20) = True
                aBit(21) = True
                aBit(22) = True
                aBit(23) = True

                aBit(24) = True
                aBit(25) = True
                aBit(26) = True
                aBit(27) = True
                aBit(28) = True
                aBit(29) = True
                aBit(30) = True
                aBit(31) = True

                aBit(32) = True
                aBit(33) = True
                aBit(34) = True
                aBit(35) = True
                aBit(36) = True
                aBit(37) = True
                aBit(38) = True
                aBit(39) = True

            Case 35
                bI2CEnabled = True
                aBit(2) = True
                aBit(3) = True
                aBit(4) = True
                aBit(5) = True
                aBit(6) = True
                aBit(7) = True
                aBit(8) = True
                aBit(9) = True
                aBit(10) = True
                aBit(11) = True
                aBit(12) = True
                aBit(13) = True

                aBit(17) = True

                aBit(21) = True
                aBit(22) = True
                aBit(23) = True
            Case 65
                aBit(2) = True
                aBit(3) = True
                aBit(4) = True
                aBit(5) = True
                aBit(6) = True
                aBit(7) = True
                aBit(8) = True
                aBit(9) = True
                aBit(10) = True
                aBit(11) = True
                aBit(12) = True
                aBit(13) = True
                aBit(14) = True
                aBit(15) = True

                aBit(17) = True

                aBit(21) = True
                aBit(22) = True
                aBit(23) = True

                aBit(24) = True
                aBit(25) = True
                aBit(26) = True
                aBit(27) = True
                aBit(28) = True
                aBit(29) = True
                aBit(30) = True
                aBit(31) = True

                aBit(37) = True
                aBit(38) = True
                aBit(39) = True
            Case 67
                aBit(2) = True
                aBit(3) = True
                aBit(4) = True
                aBit(5) = True
                aBit(6) = True
                aBit(7) = True
                aBit(8) = True
                aBit(9) = True
                aBit(10) = True
                aBit(11) = True
                aBit(12) = True
                aBit(13) = True

                aBit(17) = True

                aBit(21) = True
                aBit(22) = True
                aBit(23) = True

                aBit(24) = True
                aBit(25) = True
                aBit(26) = True
                aBit(27) = True
                aBit(28) = True
                aBit(29) = True
                aBit(30) = True
                aBit(31) = True

                aBit(37) = True
                aBit(38) = True
                aBit(39) = True
            Case Else
                sDeviceType = ""
        End Select

        For ig As Integer = 0 To 39
            aUCPin(ig) = 0
        Next

        ' aUCPin holds the physical pin number shown in the tooltip; 0 means no pin.
        Select Case DeviceType
            Case 33, 34, 35
                aUCPin(2) = 7
                aUCPin(3) = 6
                aUCPin(4) = 5
                aUCPin(5) = 4
                aUCPin(6) = 3
                aUCPin(7) = 2
                aUCPin(8) = 28
                aUCPin(9) = 27
                aUCPin(10) = 26
                aUCPin(11) = 25
                aUCPin(12) = 24
                aUCPin(13) = 23
                aUCPin(14) = 22
                aUCPin(15) = 21

                aUCPin(17) = 17

                aUCPin(21) = 13
                aUCPin(22) = 12
                aUCPin(23) = 11
            Case 65, 67
                aUCPin(2) = 7
                aUCPin(3) = 6
                aUCPin(4) = 5
                aUCPin(5) = 4
                aUCPin(6) = 3
                aUCPin(7) = 2
                aUCPin(8) = 40
                aUCPin(9) = 39
                aUCPin(10) = 38
                aUCPin(11) = 37
                aUCPin(12) = 36
                aUCPin(13) = 35
                aUCPin(14) = 34
                aUCPin(15) = 33

                aUCPin(17) = 25

                aUCPin(21) = 17
                aUCPin(22) = 16
                aUCPin(23) = 15

                aUCPin(24) = 30
                aUCPin(25) = 29
                aUCPin(26) = 28
                aUCPin(27) = 27
                aUCPin(28) = 22
                aUCPin(29) = 21
                aUCPin(30) = 20
                aUCPin(31) = 19

                aUCPin(37) = 10
                aUCPin(38) = 9
                aUCPin(39) = 8
        End Select

        Dim i As Integer
        Dim ii As Integer
        Dim ir As Integer
        Dim bi As Byte
        Dim bb As Byte
        Dim sRow As String

        ' DeviceType 0 reads no row settings, so aUCLED, aUCInvert and aUCFlash keep their
        ' previous values.
        If DeviceType <> 0 Then
            For i = 0 To UBound(aiDeviceType)
                If DeviceType = aiDeviceType(i) Then sDeviceType = asDeviceType(i)
            Next

            ' Settings live in a section per device, "UCCNC_USBLED_config_" plus the short type
            ' name, so each device type keeps its own map.
            FullInvert = Convert.ToBoolean(UC.Readkey("UCCNC_USBLED_config_" & sDeviceType, "FullInvert", "False"))

            For ir = 0 To ctrRows - 1
                ' Each row holds 8 triplets "LED,invert,flash", one per column starting from the
                ' most significant bit. For example, a first triplet "12,Y,N" sets aUCLED to 12
                ' and adds 128 to the invert byte. The default maps every column to LED 0 with no
                ' invert or flash.
                sRow = UC.Readkey("UCCNC_USBLED_config_" & sDeviceType, "Row" & ir.ToString, "0,N,N,0,N,N,0,N,N,0,N,N,0,N,N,0,N,N,0,N,N,0,N,N")
                Dim sSplit() As String = sRow.Split(",")
                bi = 0
                bb = 0
                For ii = 0 To ctrCols - 1
                    i = ir * ctrCols + ii
                    aUCLED(i) = CInt(sSplit(ii * 3))

                    ' Convert.ToInt32(True) is 1, so each "Y" adds that column's bit weight. The
                    ' eight weights sum to at most 255, which fits a Byte.
                    bi += CByte(2 ^ (ctrCols - 1 - ii) * Convert.ToInt32(sSplit(ii * 3 + 1) = "Y"))
                    bb += CByte(2 ^ (ctrCols - 1 - ii) * Convert.ToInt32(sSplit(ii * 3 + 2) = "Y"))
                Next
                aUCInvert(ir) = bi
                aUCFlash(ir) = bb
            Next
        End If

        MyForm.SetLEDs()
        If bInConfig Then
            MyCForm.DevChanged()
            MyCForm.LoadFields()
        End If
        ' Set last, after the form and config fields are refreshed, so Loop_event never sees a
        ' half-built map.
        OutputEnabled = True
    End Sub

    Private iShowCoord As Integer = 0
    ''' <summary>
    ''' Start values that an ordinary position will not equal, so the first call after
    ''' ResetLCDCoords redraws every axis.
    ''' </summary>
    Private dLastX As Double = 9.0E-100
    Private dLastY As Double = 9.0E-100
    Private dLastZ As Double = 9.0E-100
    Private dLastA As Double = 9.0E-100
    Public Sub ResetLCDCoords()
        dLastX = 9.0E-100
        dLastY = 9.0E-100
        dLastZ = 9.0E-100
        dLastA = 9.0E-100
    End Sub
    Private Sub SendCoordsToLCD()
        ' Coordinates are sent only in SET mode, so the startup show and MYBIT mode never
        ' interleave LCD writes.
        If LEDMode = 0 And bLCDEnabled Then
            Dim bBufferPrepared As Boolean = False
            Dim dXpos, dYpos, dZpos, dApos As Double
            Dim sValue As String = ""
            dXpos = UC.GetXpos()
            dYpos = UC.GetYpos()
            dZpos = UC.GetZpos()
            dApos = UC.GetApos()
            ' One axis per call, in turn X, Y, Z, A, and only if its value changed since it was
            ' last sent. Each call therefore writes at most one LCD line.
            Select Case iShowCoord
                Case 0
                    If dXpos <> dLastX Then
                        ' The four start positions are 3 past the label positions used in LCD init
                        ' (128, &HC0, &H94, &HD4), so each value follows its 3-character label,
                        ' e.g. 131 = 128 + 3.
                        BufferOut(2) = 131
                        ' For example, 12.5 gives "12.5000", which is padded and cut to its last 9
                        ' characters, "  12.5000". Longer strings keep only their last 9
                        ' characters.
                        sValue = Right("    " & d2s(dXpos, 4), 9)
                        dLastX = dXpos
                        bBufferPrepared = True
                    End If
                Case 1
                    If dYpos <> dLastY Then
                        BufferOut(2) = 195
                        sValue = Right("    " & d2s(dYpos, 4), 9)
                        dLastY = dYpos
                        bBufferPrepared = True
                    End If
                Case 2
                    If dZpos <> dLastZ Then
                        BufferOut(2) = 151
                        sValue = Right("    " & d2s(dZpos, 4), 9)
                        dLastZ = dZpos
                        bBufferPrepared = True
                    End If
                Case 3
                    If dApos <> dLastA Then
                        BufferOut(2) = 215
                        sValue = Right("    " & d2s(dApos, 4), 9)
                        dLastA = dApos
                        bBufferPrepared = True
                    End If
            End Select
            If bBufferPrepared Then
                BufferOut(1) = 179
                For i As Integer = 0 To 8
                    BufferOut(3 + i) = CByte(Asc(Mid(sValue, i + 1, 1)))
                Next
                ' A 0 follows the 9 characters, as byte 6 does after the label in LCD init.
                BufferOut(12) = 0
                WriteI2CHIDData()
            End If
            iShowCoord = IIf(iShowCoord = 3, 0, iShowCoord + 1)
        End If
    End Sub

    Public Shared Function d2s(ByVal value As Double, ByVal Decimals As Integer) As String
        ' The same text on every system: "." before the decimals and no thousands separator, which
        ' would make 1234.5 ten characters, one more than the LCD field.
        Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat
        nfi.NumberDecimalDigits = Decimals
        nfi.NumberDecimalSeparator = "."
        nfi.NumberGroupSeparator = ""

        d2s = value.ToString("N", nfi)
    End Function
    Public Shared Function i2hex(ByVal value As Integer) As String
        ' Two hex digits, e.g. 10 gives "0A"; values above 255 keep only their last two digits.
        i2hex = Right("0" & Hex(value), 2)
    End Function

#Region "HID related stuffs"
    Public Const VendorID As Integer = &HDA5 'HID device's vendor id
    Public Const ProductID As Integer = 2 'HID device's product id

    Private Const BufferInSize As Integer = 64 'HID device buffer size
    Private Const BufferOutSize As Integer = 64 'HID device buffer size

    ''' <summary>
    ''' (64) declares 65 elements, 0..64. Element 0 is the HID report byte, which both write
    ''' routines set to 0.
    ''' </summary>
    Public Shared BufferIn(BufferInSize) As Byte 'variable for temporary keep HID in data
    Public Shared BufferOut(BufferOutSize) As Byte 'variable for temporary keep HID out data

    Private MyHandle As Long   'variable to save current HID handle

    Private HIDConnected As Boolean = False   'Is the HID dll connected

    Public Sub USB_Init(ByVal USBForm As PluginForm)
        MyHandle = HIDDLLInterface.hidGetHandle(VendorID, ProductID)    'Get HID device handle based on the Vendor and Product ID's
        If MyHandle = 0 Then    'if there's no device then must be some problem in the device
            HIDDLLInterface.ConnectToHID(USBForm) 'because the dll has to be referenced to asking for notifications (for PnP)
            HIDConnected = True 'it means that the dll is connected (the program will have feedbacks about PnP)
            MyHandle = HIDDLLInterface.hidGetHandle(VendorID, ProductID)    'Get HID device handle based on the Vendor and Product ID's
            If MyHandle = 0 Then 'if there's no device then must be some problem in the device
                MyForm.TextBox1.AppendText("Device not found" & vbCrLf)
                USBConnected = False
                If LEDMode = 5 Then
                    LEDMode = 4
                    ' StartupCnt = 1 makes the next mode 4 call reach 0 at once and go to SET
                    ' mode. This skips the all-off step, which fires only at 10.
                    StartupCnt = 1
                End If
            Else
                USBConnected = True 'Set connection
            End If
        Else
            USBConnected = True 'Set connection
        End If
    End Sub

    Public Sub USB_Close()
        If HIDConnected Then
            If USBConnected Then
                If FullInvert Then
                    BufferOut(1) = 129 'DeviceCode for PIC18Fx550
                Else
                    BufferOut(1) = 130 'DeviceCode for PIC18Fx550
                End If
                WriteHIDData() 'WE ARE SENDING THE DATA TO THE HID

                If bLCDEnabled Then
                    BufferOut(1) = 180
                    BufferOut(2) = 0
                    WriteI2CHIDData()
                    BufferOut(1) = 177
                    WriteI2CHIDData()
                End If
            End If
            HIDDLLInterface.DisconnectFromHID() 'because the dll has to be dereferenced
            USBConnected = False
        End If
    End Sub

    Public Sub OnPlugged(ByVal pHandle As Integer)
        If HIDDLLInterface.hidGetVendorID(pHandle) = VendorID And HIDDLLInterface.hidGetProductID(pHandle) = ProductID Then 'if the devices is plugged in and have the same id as the desired one
        End If
    End Sub

    Public Sub OnUnplugged(ByVal pHandle As Integer)
        If HIDDLLInterface.hidGetVendorID(pHandle) = VendorID And HIDDLLInterface.hidGetProductID(pHandle) = ProductID Then 'if the devices is unplugged and have the same id as the desired one
            HIDDLLInterface.hidSetReadNotify(HIDDLLInterface.hidGetHandle(VendorID, ProductID), False) 'set read notify to false, so, there's no more data available
        End If
    End Sub

    Public Sub OnChanged() 'if there's any change on the System
        Dim lngHandle As Integer = HIDDLLInterface.hidGetHandle(VendorID, ProductID) 'if there's any change, the current handle won't be valid, so, the program must refresh the handle information
        HIDDLLInterface.hidSetReadNotify(lngHandle, True) 'so, now, as we have the right handle to start reading data from the HID, enable the reading routene to start comnunication
        If USBConnected Then
            BufferOut(1) = 131 'DeviceCode for PIC18Fx550
            WriteHIDData() 'WE ARE SENDING THD DATA TO THE HID
        End If
    End Sub

    Public Sub OnRead(ByVal pHandle As Integer)
        If HIDDLLInterface.hidRead(pHandle, BufferIn(0)) Then
            MyForm.TextBox1.AppendText("- OnRead." & vbCrLf)
            MyForm.TextBox1.AppendText("  - " & BufferIn(0) & ", " & BufferIn(1) & ", " & BufferIn(2) & ", " & BufferIn(3) & vbCrLf)
        End If
    End Sub

    Public Sub WriteHIDData() 'Write the current data on the BufferOUT
        BufferOut(0) = 0 'BufferOut(0) is ALWAYS 0 - its a "protocol byte" for HID

        Try
            If USBConnected Then
                HIDDLLInterface.hidWriteEx(VendorID, ProductID, BufferOut(0)) 'send out the data to the HID device
            Else
                If MyForm.IsDisposed Then
                    MsgBox("%WTF?")
                Else
                    MyForm.TextBox1.AppendText("%")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub I2CGetReady()
        Do While Not bI2CReady
            Application.DoEvents()
        Loop
    End Sub
    Public Sub SetI2CTask(ByVal iTask As Integer)
        If Not USBConnected Then Exit Sub
        If Not bI2CEnabled Then Exit Sub
        ' Waits until the running task has finished. The request is dropped without a connected
        ' device or I2C support.
        Do While I2CTask <> I2CTask_None
            Application.DoEvents()
        Loop
        I2CTask = iTask
    End Sub

    Public Sub I2CTasks()
        If Not USBConnected Then Exit Sub
        If Not bI2CEnabled Then Exit Sub
        I2CTaskReady = False
        Dim i As Integer
        Select Case I2CTask
            Case I2CTask_None

            Case I2CTask_Discovery
                MyForm.TextBox1.AppendText("Discovery: ")
                ' Probes addresses &H20..&H27, so aMCPPresent(i) is the result for address &H20 +
                ' i. LCD init follows only when aMCPPresent(0) is set.
                For i = 0 To 7
                    BufferOut(1) = 160
                    BufferOut(2) = CByte(&H20 + i)
                    WriteI2CHIDData()
                    I2CGetReady()
                    MyForm.TextBox1.AppendText(IIf(aMCPPresent(i), "Y", "N"))
                Next
                MyForm.TextBox1.AppendText(" OK" & vbCrLf)
                If aMCPPresent(0) Then
                    I2CTask = I2CTask_LCDInit
                Else
                    I2CTask = I2CTask_None
                End If

            Case I2CTask_LCDInit
                ' Off during init so SendCoordsToLCD cannot send coordinates between these
                ' commands.
                bLCDEnabled = False

                BufferOut(1) = 176
                WriteI2CHIDData()
                I2CGetReady()

                BufferOut(1) = 178
                BufferOut(2) = 12   ' clear dysplay, clear home
                WriteI2CHIDData()
                I2CGetReady()

                Dim sLabel As String = "X: "
                BufferOut(1) = 179
                BufferOut(2) = 128
                For i = 0 To 2
                    BufferOut(3 + i) = CByte(Asc(Mid(sLabel, i + 1, 1)))
                Next
                BufferOut(6) = 0
                WriteI2CHIDData()
                I2CGetReady()

                ' The loop may send LED data between these writes, so each label write fills
                ' bytes 1..6 again: 179, the address, the letter, ": " and the 0.
                BufferOut(1) = 179
                BufferOut(2) = &HC0
                BufferOut(3) = Asc("Y")
                BufferOut(4) = Asc(":")
                BufferOut(5) = Asc(" ")
                BufferOut(6) = 0
                WriteI2CHIDData()
                I2CGetReady()

                BufferOut(1) = 179
                BufferOut(2) = &H94
                BufferOut(3) = Asc("Z")
                BufferOut(4) = Asc(":")
                BufferOut(5) = Asc(" ")
                BufferOut(6) = 0
                WriteI2CHIDData()
                I2CGetReady()

                BufferOut(1) = 179
                BufferOut(2) = &HD4
                BufferOut(3) = Asc("A")
                BufferOut(4) = Asc(":")
                BufferOut(5) = Asc(" ")
                BufferOut(6) = 0
                WriteI2CHIDData()
                I2CGetReady()

                ' After the clear, the last values are forgotten so every axis is written again.
                ResetLCDCoords()
                bLCDEnabled = True

                I2CTask = I2CTask_None

            Case I2CTask_GetKey
                BufferOut(1) = 182
                WriteI2CHIDData()
                I2CGetReady()
                I2CTask = I2CTask_None

        End Select
        I2CTaskReady = True
    End Sub

    Public Sub WriteI2CHIDData() 'Write the current data on the BufferOUT
        BufferOut(0) = 0 'BufferOut(0) is ALWAYS 0 - its a "protocol byte" for HID

        Try
            If USBConnected Then
                ' Cleared before each I2C write. I2CGetReady spins until it becomes True again and
                ' pumps window messages meanwhile.
                bI2CReady = False
                HIDDLLInterface.hidWriteEx(VendorID, ProductID, BufferOut(0)) 'send out the data to the HID device
            Else
                If MyForm.IsDisposed Then
                    MsgBox("%WTF?")
                Else
                    MyForm.TextBox1.AppendText("%")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
