' Stand-in for the USB HID LED board (PIC18F2550/4550) and the Windows HID DLL that links the
' plug-in to it, neither of which can be had here. It simulates one board with the vendor ID
' &HDA5 and product ID 2, attached at start when the environment variable USBLED_DEVICE holds its
' device type, answers the plug-in's 65-byte reports as the board does, and prints to standard
' output what the board shows: its port outputs and the text of its 4 x 20 LCD on the I2C bus.
' Events reach the form on its UI thread, posted like window messages, never inside the write
' that caused them. The host program's plug, unplug and keys commands call Plug, Unplug and
' SetKeypad.
Public Module HIDDLLInterface
    Private Const BoardVendorID As Integer = &HDA5
    Private Const BoardProductID As Integer = 2
    Private Const ExpanderAddress As Byte = &H20    'The one I2C port expander, driving the LCD

    Private BoardType As Integer = CInt(Val(Environment.GetEnvironmentVariable("USBLED_DEVICE")))
    Private Attached As Boolean = BoardType <> 0
    Private BoardHandle As Integer = 1  'Handles 1..BoardHandle all name the board
    Private USBForm As PluginForm       'Gets the events while the link is up
    Private ReadNotify As Boolean = False
    Private Keypad As Byte = 0
    Private Reply() As Byte             'The report that hidRead hands over
    Private LastPorts As String = ""
    Private LastLCD As String = ""
    Private LCDText() As String = BlankLCD()
    Private LCDOn As Boolean = False

    Public Sub ConnectToHID(ByVal form As PluginForm)
        USBForm = form
        Post(Sub() form.OnChanged())
    End Sub

    Public Sub DisconnectFromHID()
        USBForm = Nothing
    End Sub

    Public Function hidGetHandle(ByVal pVendorID As Integer, ByVal pProductID As Integer) As Integer
        If USBForm IsNot Nothing AndAlso Attached AndAlso pVendorID = BoardVendorID AndAlso pProductID = BoardProductID Then Return BoardHandle
        Return 0
    End Function

    Public Function hidGetVendorID(ByVal pHandle As Integer) As Integer
        Return IIf(pHandle > 0 AndAlso pHandle <= BoardHandle, BoardVendorID, 0)
    End Function

    Public Function hidGetProductID(ByVal pHandle As Integer) As Integer
        Return IIf(pHandle > 0 AndAlso pHandle <= BoardHandle, BoardProductID, 0)
    End Function

    Public Sub hidSetReadNotify(ByVal pHandle As Integer, ByVal pValue As Boolean)
        If pHandle = BoardHandle Then ReadNotify = pValue
    End Sub

    Public Function hidRead(ByVal pHandle As Integer, ByRef pData As Byte) As Boolean
        If pHandle <> BoardHandle OrElse Reply Is Nothing Then Return False
        Reply.CopyTo(UCCNCplugin.BufferIn, 0)
        Reply = Nothing
        Return True
    End Function

    Public Function hidWriteEx(ByVal pVendorID As Integer, ByVal pProductID As Integer, ByRef pData As Byte) As Boolean
        If hidGetHandle(pVendorID, pProductID) = 0 Then Return False
        Dim b() As Byte = UCCNCplugin.BufferOut
        Select Case b(1)
            Case 128
                ShowPorts("Board ports A:" & Bits(b(2)) & " B:" & Bits(b(3)) & " C:" & Bits(b(4)) & " D:" & Bits(b(5)) & " E:" & Bits(b(6)))
            Case 129
                ShowPorts("Board ports: all outputs high")
            Case 130
                ShowPorts("Board ports: all outputs low")
            Case 131
                Answer(&H83, CByte(BoardType))
            Case &HBF
                Answer(&HBF)
            Case 160
                Answer(&HA0, b(2), IIf(b(2) = ExpanderAddress, 1, 0))
            Case 176 To 180
                If b(1) = 176 Or b(1) = 178 Then
                    LCDText = BlankLCD()
                    LCDOn = True
                ElseIf b(1) = 177 Then
                    LCDOn = False
                ElseIf b(1) = 179 Then
                    WriteLCD(b)
                End If
                ShowLCD()
                Answer(&HBF)
            Case &HB6
                Answer(&HB6, 0, Keypad)
            Case Else
                Answer(b(1))    'An unknown command comes back as it went
        End Select
        Return True
    End Function

    Public Sub Plug(ByVal DeviceType As Integer)
        BoardType = DeviceType
        Attached = True
        BoardHandle += 1
        ReadNotify = False
        LastPorts = ""
        LastLCD = ""
        LCDText = BlankLCD()
        LCDOn = False
        Dim h As Integer = BoardHandle
        Post(Sub() USBForm.OnPlugged(h))
        Post(Sub() USBForm.OnChanged())
    End Sub

    Public Sub Unplug()
        Attached = False
        Dim h As Integer = BoardHandle
        Post(Sub() USBForm.OnUnplugged(h))
        Post(Sub() USBForm.OnChanged())
    End Sub

    Public Sub SetKeypad(ByVal Value As Byte)
        Keypad = Value
    End Sub

    ' Hands the action to the form's UI thread, where it runs while the link is still up.
    Private Sub Post(ByVal action As MethodInvoker)
        Dim form As PluginForm = USBForm
        If form Is Nothing OrElse form.IsDisposed OrElse Not form.IsHandleCreated Then Exit Sub
        form.BeginInvoke(New MethodInvoker(Sub() If USBForm Is form Then action()))
    End Sub

    ' The board's reply report: code first, then its data; read by the form's OnRead.
    Private Sub Answer(ByVal ParamArray data() As Byte)
        Dim report(64) As Byte
        data.CopyTo(report, 1)
        Dim h As Integer = BoardHandle
        Post(Sub()
                 If Not (Attached AndAlso ReadNotify AndAlso h = BoardHandle) Then Exit Sub
                 Reply = report
                 USBForm.OnRead(h)
             End Sub)
    End Sub

    Private Function Bits(ByVal value As Byte) As String
        Return Convert.ToString(value, 2).PadLeft(8, "0"c)
    End Function

    Private Sub ShowPorts(ByVal text As String)
        If text = LastPorts Then Exit Sub
        LastPorts = text
        Console.WriteLine(text)
    End Sub

    ' 176 switches the LCD on and 177 off; 176 and 178 clear it.
    ' 179: the characters from byte 3 up to a 0, written from the display address in byte 2;
    ' &H80, &HC0, &H94 and &HD4 start lines 1 to 4.
    Private Sub WriteLCD(ByVal b() As Byte)
        Dim address As Integer = b(2) And &H7F
        Dim line As Integer = -1
        Dim col As Integer
        Select Case address
            Case 0 To 19 : line = 0 : col = address
            Case &H40 To &H53 : line = 1 : col = address - &H40
            Case &H14 To &H27 : line = 2 : col = address - &H14
            Case &H54 To &H67 : line = 3 : col = address - &H54
        End Select
        If line < 0 Then Exit Sub
        For i As Integer = 3 To 64
            If b(i) = 0 Or col >= 20 Then Exit For
            Mid(LCDText(line), col + 1, 1) = Chr(b(i))
            col += 1
        Next
    End Sub

    Private Function BlankLCD() As String()
        Return Enumerable.Repeat(Space(20), 4).ToArray()
    End Function

    Private Sub ShowLCD()
        Dim text As String = "Board LCD: off"
        If LCDOn Then text = "Board LCD:" & Environment.NewLine & "|" & String.Join("|" & Environment.NewLine & "|", LCDText) & "|"
        If text = LastLCD Then Exit Sub
        LastLCD = text
        Console.WriteLine(text)
    End Sub
End Module
