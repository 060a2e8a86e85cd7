' Stand-in for the CNC host program: it does the host's part for the plug-in and no more. It keeps
' the profile in profile.ini beside the exe, creates the plug-in, calls its events, calls
' Loop_event about every 20 ms, and carries out commands typed on standard input on the UI
' thread (see README.md). Its Documentation folder holds the host's LEDs_by_number.htm.
Imports System.Collections.Concurrent
Imports System.IO

Module Program
    Private ReadOnly Commands As New ConcurrentQueue(Of String)
    Private UC As Plugininterface.Entry
    Private Plugin As UCCNC_USBLED.UCCNCplugin
    Private Quitting As Boolean = False

    Sub Main()
        UC = New Plugininterface.Entry(Path.Combine(Application.StartupPath, "profile.ini"))
        Plugin = New UCCNC_USBLED.UCCNCplugin()
        Plugin.Init_event(UC)
        Dim props As Plugininterface.Entry.Pluginproperties = Plugin.Getproperties_event(New Plugininterface.Entry.Pluginproperties())
        Console.WriteLine("Plug-in: " & props.pluginname & ", by " & props.author & ", version " & props.pluginversion)
        If UC.Readkey("Plugins_callstartup", "UCCNC_USBLED.dll", "True") <> "False" Then Plugin.Startup_event()

        Dim reader As New Threading.Thread(
            Sub()
                Dim line As String = Console.ReadLine()
                Do Until line Is Nothing
                    Commands.Enqueue(line)
                    line = Console.ReadLine()
                Loop
                Commands.Enqueue("quit")
            End Sub)
        reader.IsBackground = True
        reader.Start()

        Dim tmrLoop As New Timer With {.Interval = 20}
        AddHandler tmrLoop.Tick, AddressOf Tick
        tmrLoop.Start()
        Application.Run()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If Quitting Then
            ' Ends once the plug-in's panel has closed.
            If Not Application.OpenForms.OfType(Of UCCNC_USBLED.PluginForm).Any() Then Application.ExitThread()
            Exit Sub
        End If
        Dim line As String = Nothing
        Do While Commands.TryDequeue(line)
            Try
                Execute(line.Trim().Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
            Catch ex As Exception
                Console.WriteLine("? " & line & ": " & ex.Message)
            End Try
            If Quitting Then Exit Sub
        Loop
        Plugin.Loop_event()
    End Sub

    Private Sub Execute(ByVal w() As String)
        If w.Length = 0 Then Exit Sub
        Select Case w(0).ToLower()
            Case "led"
                If w(2).ToLower() = "on" Then UC.LitLEDs.Add(CInt(w(1))) Else UC.LitLEDs.Remove(CInt(w(1)))
            Case "pos"
                Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                UC.Xpos = Double.Parse(w(1), inv)
                UC.Ypos = Double.Parse(w(2), inv)
                UC.Zpos = Double.Parse(w(3), inv)
                UC.Apos = Double.Parse(w(4), inv)
            Case "show"
                Plugin.Showup_event()
            Case "config"
                Plugin.Configure_event()
            Case "button"
                Plugin.Buttonpress_event(CInt(w(1)), True)
            Case "plug"
                UCCNC_USBLED.HIDDLLInterface.Plug(CInt(w(1)))
            Case "unplug"
                UCCNC_USBLED.HIDDLLInterface.Unplug()
            Case "keys"
                UCCNC_USBLED.HIDDLLInterface.SetKeypad(CByte(w(1)))
            Case "quit"
                Quitting = True
                Plugin.Shutdown_event()
            Case Else
                Console.WriteLine("? " & String.Join(" ", w))
        End Select
    End Sub
End Module
