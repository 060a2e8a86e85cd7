Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Joins the plug-in as the host program (stubs/UCCNC) does: an Entry on a profile of the test's
' own, Init_event, Startup_event and Loop_event, with the board stand-in's printed output caught.
Friend Class HostRun
    Implements IDisposable

    Public ReadOnly UC As Plugininterface.Entry
    Public ReadOnly Plugin As New UCCNCplugin()
    Public ReadOnly Panel As PluginForm
    Public ReadOnly ProfilePath As String = IO.Path.GetTempFileName()
    Private ReadOnly Board As New IO.StringWriter()
    Private ReadOnly StdOut As IO.TextWriter = Console.Out

    ' BoardType 0: no board attached at start.
    Public Sub New(ByVal BoardType As Integer, Optional ByVal Profile As String = "")
        IO.File.WriteAllText(ProfilePath, Profile)
        If BoardType = 0 Then HIDDLLInterface.Unplug() Else HIDDLLInterface.Plug(BoardType)
        Console.SetOut(Board)
        UC = New Plugininterface.Entry(ProfilePath)
        Plugin.Init_event(UC)
        Plugin.Startup_event()
        Panel = Application.OpenForms.OfType(Of PluginForm)().Last()
    End Sub

    ' One host loop each: window messages, then Loop_event; Pause gives the form's timers time.
    Public Sub Loops(ByVal Count As Integer, Optional ByVal Pause As Integer = 0)
        For i As Integer = 1 To Count
            Application.DoEvents()
            Plugin.Loop_event()
            Application.DoEvents()
            If Pause > 0 Then Threading.Thread.Sleep(Pause)
        Next
    End Sub

    ' Host loops about every 20 ms, as the host's timer runs them, until Done; 10 s at most.
    Public Sub LoopUntil(ByVal Done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until Done() OrElse sw.ElapsedMilliseconds > 10000
            Loops(1, 20)
        Loop
    End Sub

    ' Loops until the start-up show is over and the panel's controls are unlocked.
    Public Sub Started()
        Loops(60)
        Assert.True(Panel.btnConfig.Enabled)
    End Sub

    Public ReadOnly Property Log As String
        Get
            Return Panel.TextBox1.Text
        End Get
    End Property

    ' What the board stand-in printed, and its last line that starts with Prefix.
    Public ReadOnly Property BoardOutput As String
        Get
            Return Board.ToString().Replace(vbCr, "")
        End Get
    End Property
    Public Function LastBoard(ByVal Prefix As String) As String
        Return BoardOutput.Split(CChar(vbLf)).LastOrDefault(Function(l) l.StartsWith(Prefix))
    End Function

    Public Function Profile() As String
        Return IO.File.ReadAllText(ProfilePath).Replace(vbCr, "")
    End Function

    Public Shared Function IsLit(ByVal Cell As Integer) As Boolean
        Return CType(PluginForm.aLEDs(Cell).Image, Bitmap).GetPixel(8, 8).G > 150
    End Function

    Public Shared Function LitCells() As Integer()
        Return Enumerable.Range(0, 40).Where(Function(i) UCCNCplugin.aBit(i) AndAlso IsLit(i)).ToArray()
    End Function

    Public Shared Function VisibleCells(ByVal Cells As IEnumerable(Of Control)) As Integer()
        Return Cells.Where(Function(c) c.Visible).Select(Function(c) CInt(c.Tag)).OrderBy(Function(i) i).ToArray()
    End Function

    Public Shared Function Config() As ConfigForm
        Return Application.OpenForms.OfType(Of ConfigForm)().SingleOrDefault()
    End Function

    Public Shared Function Field(ByVal Cell As Integer) As NumericUpDown
        Return Config().Controls.OfType(Of NumericUpDown)().Single(Function(f) CInt(f.Tag) = Cell)
    End Function

    ' Raises a protected On<Event> of a control, as a click of the user's would.
    Public Shared Sub Raise(ByVal Target As Control, ByVal Method As String, ByVal e As EventArgs)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(Target, {e})
    End Sub

    ' Runs Action on the open form titled Title once it shows, e.g. a modal dialog. A dialog that
    ' Action leaves open is closed 3 s later and Forced is set, so that no test waits for ever.
    Public Shared Forced As Boolean
    Public Shared Sub WhenShown(ByVal Title As String, ByVal Action As Action(Of Form))
        Dim tmr As New Timer With {.Interval = 50}
        Dim acted As Stopwatch = Nothing
        Forced = False
        AddHandler tmr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.Text = Title)
                                 If acted Is Nothing AndAlso f IsNot Nothing Then
                                     acted = Stopwatch.StartNew()
                                     Action(f)
                                 ElseIf acted IsNot Nothing AndAlso (f Is Nothing OrElse acted.ElapsedMilliseconds > 3000) Then
                                     tmr.Stop()
                                     Forced = f IsNot Nothing
                                     If Forced Then f.Close()
                                 End If
                             End Sub
        tmr.Start()
    End Sub

    Public Sub Pump(ByVal Done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until Done() OrElse sw.ElapsedMilliseconds > 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub Shutdown()
        Plugin.Shutdown_event()
        Pump(Function() Panel.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Panel.IsDisposed Then Shutdown()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Close()
        Next
        Console.SetOut(StdOut)
        IO.File.Delete(ProfilePath)
    End Sub
End Class

' The host's loop, run also while the plug-in pumps window messages in an I2C task, waiting for the
' board's reply, as the host's loop runs beside the plug-in. A reply still missing after 2 s is
' given up and the wait released, so that the test fails instead of hanging.
Friend Class LoopDuringI2CTasks
    Implements IMessageFilter, IDisposable

    Private ReadOnly Plugin As UCCNCplugin
    Private ReadOnly Watchdog As Threading.Timer
    Private Waits As Integer

    Public Sub New(ByVal Plugin As UCCNCplugin)
        Me.Plugin = Plugin
        Application.AddMessageFilter(Me)
        Watchdog = New Threading.Timer(Sub()
                                           Waits = If(Plugin.bI2CReady, 0, Waits + 1)
                                           If Waits >= 4 Then Plugin.bI2CReady = True
                                       End Sub, Nothing, 500, 500)
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If Not Plugin.I2CTaskReady Then Plugin.Loop_event()
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Watchdog.Dispose()
        Application.RemoveMessageFilter(Me)
    End Sub
End Class

' The host reads its Documentation folder from beside its exe. Under dotnet test that exe is the
' test host's, so a test that needs the folder runs again in a process of its own, started from
' this folder (Main below), where the folder has been copied.
Public Module InFolder
    Public Sub Run(ByVal Body As Action, <CallerMemberName> Optional ByVal Test As String = "")
        Dim exe As String = New Uri(GetType(InFolder).Assembly.CodeBase).LocalPath
        If Application.StartupPath = IO.Path.GetDirectoryName(exe) Then
            Body()
            Exit Sub
        End If
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & Test) With {
            .UseShellExecute = False, .RedirectStandardError = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, err)
        End Using
    End Sub

    Public Function Main(ByVal args() As String) As Integer
        Dim test As MethodInfo = GetType(InFolder).Assembly.GetTypes().SelectMany(Function(t) t.GetMethods()).Single(Function(m) m.Name = args(0))
        Try
            test.Invoke(Activator.CreateInstance(test.DeclaringType), Nothing)
            Return 0
        Catch ex As TargetInvocationException
            Console.Error.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function
End Module
