Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports RoutinesRequiredByExamples
Imports Xunit

' Drives the real isoLynxDemoForm as a user does, on a UI thread of its own, through the library
' replacement from stubs/ and device stand-ins that each test starts: unit 1 on tcp:502 (the
' Ethernet path, pointed here by SLXCOM_HOST) and unit 31 on the far end of a socat pty pair whose
' near end is a /dev/ttyUSBn that the form lists.
Public Class DemoFormTests
    Implements IDisposable

    Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Controls that must stay disabled until a connect succeeds and be enabled afterwards.
    ''' </summary>
    Private Shared ReadOnly DeviceControls As String() = {"HScrollBarVOut", "TextBoxVOut", "TextBoxTemperature", "TextBoxPotInput", "TextBoxDChan0", "ButtonDChan1Change", "ButtonDChan1Blink"}
    ''' <summary>
    ''' Controls that are enabled before connecting and after a failed connect, and disabled once
    ''' connected.
    ''' </summary>
    Private Shared ReadOnly ConnectionControls As String() = {"RadioButtonEthernet", "RadioButtonSerial", "ListBoxSerialPorts", "ButtonConnect"}
    ''' <summary>
    ''' Unique per test because the GUID in "N" format is appended; it holds the far pty link and is
    ''' removed recursively in Dispose.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "demo-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly serialPort As String
    Private ReadOnly helpers As New List(Of Process)
    ''' <summary>
    ''' Filled on the output-callback thread and read on the test thread, so every access locks the
    ''' list itself.
    ''' </summary>
    Private ReadOnly servedLines As New List(Of String)
    ''' <summary>
    ''' Set only by OpenForm's poll, so Ui, Act, Click and Text must not run before OpenForm.
    ''' </summary>
    Private form As isoLynxDemoForm
    Private uiThread As Thread

    Public Sub New()
        Environment.SetEnvironmentVariable("SLXCOM_HOST", "127.0.0.1")
        Directory.CreateDirectory(folder)
        ' Skips names that already exist, so the link never replaces a real device; if ttyUSB70
        ' and ttyUSB71 exist, serialPort becomes /dev/ttyUSB72.
        Dim n As Integer = 70
        Do While File.Exists("/dev/ttyUSB" & n)
            n += 1
        Loop
        serialPort = "/dev/ttyUSB" & n
        ' raw,echo=0 passes bytes through unchanged and without echoing them back to the sender.
        Start("socat", $"pty,raw,echo=0,link={serialPort} pty,raw,echo=0,link={folder}/device")
        ' socat creates the links after it starts, so the test waits until both paths exist.
        WaitFor(Function() File.Exists(serialPort) AndAlso File.Exists(folder & "/device"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Close must run on the UI thread, so it is posted; the bounded Join keeps a hung window
        ' from stalling cleanup indefinitely.
        If uiThread IsNot Nothing AndAlso uiThread.IsAlive Then
            form.BeginInvoke(New Action(AddressOf form.Close))
            uiThread.Join(10000)
        End If
        ' Waiting after Kill lets each helper release its pty or socket before the files are
        ' deleted.
        For Each helper In helpers
            If Not helper.HasExited Then helper.Kill()
            helper.WaitForExit()
        Next
        ' The link lives outside folder, so it is removed on its own; File.Delete does not throw
        ' when the file is already gone.
        File.Delete(serialPort)
        Directory.Delete(folder, True)
    End Sub

    Private Function Start(file As String, args As String) As Process
        ' Output is redirected so callers can read it either asynchronously, as StartDevice does,
        ' or with ReadToEnd.
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim helper As Process = Process.Start(info)
        ' Recording every helper lets Dispose stop it even when the test fails midway.
        helpers.Add(helper)
        Return helper
    End Function

    ' A stand-in with the inputs that the tests read back; what it prints is kept in servedLines.
    Private Sub StartDevice(port As String, id As Integer, Optional more As String = "")
        ' The fixed key=value inputs here are what the tests' expected readings and revisions
        ' depend on; more adds per-test entries such as a comm board.
        Dim device As Process = Start(Path.Combine(Bin, "slxdevice"), $"{port} {id} a1=8192 a2=1638 d0=1 fw0=SYS-2.10 fw1=DIG-3.01 {more}")
        ' A null Data marks the end of the stream and is dropped.
        AddHandler device.OutputDataReceived, Sub(sender, e)
                                                   SyncLock servedLines
                                                       If e.Data IsNot Nothing Then servedLines.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        ' Asynchronous reading starts only after the handler is attached, so no line is missed.
        device.BeginOutputReadLine()
        WaitFor(Function() Served("unit "), "for the stand-in")
    End Sub

    ''' <summary>
    ''' Prefix match over every line printed so far, so an event is found no matter when it arrived.
    ''' </summary>
    Private Function Served(start As String) As Boolean
        SyncLock servedLines
            Return servedLines.Any(Function(l) l.StartsWith(start))
        End SyncLock
    End Function

    ' The values written to digital channel 1, in order.
    Private Function Channel1Writes() As Integer()
        SyncLock servedLines
            ' Substring(19) skips exactly the 19-character prefix, so "write digital 1-1: 0"
            ' yields 0.
            Return servedLines.Where(Function(l) l.StartsWith("write digital 1-1: ")).Select(Function(l) CInt(l.Substring(19))).ToArray()
        End SyncLock
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 10 s; a timeout fails the test with, for example, "timed out
    ''' waiting for the window".
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean), Optional what As String = "")
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        Do Until condition()
            Assert.True(DateTime.Now < deadline, "timed out waiting " & what)
            Thread.Sleep(50)
        Loop
    End Sub

    ' Starts the program's own entry point on a UI thread and waits for its window.
    Private Sub OpenForm()
        ' The entry point runs the program's message loop, which returns only when the window
        ' closes, so a finished Join means the window is gone.
        uiThread = New Thread(Sub() GetType(isoLynxDemoForm).Assembly.EntryPoint.Invoke(Nothing, Nothing))
        ' Windows Forms needs a single-threaded apartment, and this must be set before Start.
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        ' The check assigns form as a side effect, so form is set once this wait returns.
        WaitFor(Function()
                    form = Application.OpenForms.OfType(Of isoLynxDemoForm)().FirstOrDefault()
                    Return form IsNot Nothing AndAlso form.IsHandleCreated AndAlso form.Visible
                End Function, "for the window")
        ' The speed help text is filled during load, so a non-empty value shows load has run.
        WaitFor(Function() Text("TextBoxSerialSpeedHelp") <> "", "for the window to load")
    End Sub

    Private Function Ui(Of T)(read As Func(Of T)) As T
        ' Invoke runs read on the UI thread and blocks until it returns, since controls may only
        ' be touched from the thread that created them.
        Return DirectCast(form.Invoke(read), T)
    End Function

    Private Sub Act(action As Action)
        form.Invoke(action)
    End Sub

    Private Function Find(name As String) As Control
        ' Searches nested containers too; indexing (0) throws if no control has that name.
        Return form.Controls.Find(name, True)(0)
    End Function

    ' Clicks without waiting, since the click may raise a message box.
    Private Sub Click(name As String)
        Dim button As Object = Find(name)
        ' Typed as Object so PerformClick binds late and one helper serves every control the tests
        ' click.
        form.BeginInvoke(New Action(Sub() button.PerformClick()))
    End Sub

    Private Function Text(name As String) As String
        Return Ui(Function() Find(name).Text)
    End Function

    Private Function Revisions() As String()
        Return {Text("TextBoxFWRevSystem"), Text("TextBoxFWRevEthernet"), Text("TextBoxFWRevDigital")}
    End Function

    Private Function Enabled(names As String()) As Boolean()
        Return Ui(Function() names.Select(Function(n) Find(n).Enabled).ToArray())
    End Function

    ' Waits for the message box that the form raises, closes it and returns its text.
    Private Function CloseMessageBox() As String
        Dim message As String = Nothing
        WaitFor(Function() Ui(Function()
                                  ' Any open form other than the main window is taken to be the
                                  ' message box.
                                  Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                                  If box Is Nothing Then Return False
                                  ' The box's text is read from its non-public msgbox_text field
                                  ' through reflection.
                                  message = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                  box.Close()
                                  Return True
                              End Function), "for a message box")
        Return message
    End Function

    Private Sub SelectSerialPort()
        Act(Sub() DirectCast(Find("ListBoxSerialPorts"), ListBox).SelectedItem = serialPort)
    End Sub

    ' Opens the window, chooses the connection, connects and waits for the first tick.
    Private Sub Connect(choose As Action)
        OpenForm()
        choose()
        Click("ButtonConnect")
        ' TextBoxVOut stays empty until the first tick fills it, so this marks a live connection.
        WaitFor(Function() Text("TextBoxVOut") <> "", "for the first tick")
    End Sub

    ' Connects over Ethernet to a stand-in with an Ethernet board.
    Private Sub ConnectOverEthernet()
        StartDevice("tcp:502", 1, "comm0=ETH-1.04")
        Connect(Sub() Click("RadioButtonEthernet"))
    End Sub

    <Fact>
    Public Sub OpensWithPortsListedAndOnlyTheConnectionChoicesEnabled()
        OpenForm()
        Dim ports As String() = Ui(Function() DirectCast(Find("ListBoxSerialPorts"), ListBox).Items.Cast(Of String)().ToArray())
        Assert.Contains(serialPort, ports)
        Assert.Contains("this demo is fixed at 19.2K", Text("TextBoxSerialSpeedHelp"))
        ' Before any choice, Connect and every device control are disabled.
        Assert.All(Enabled(DeviceControls.Concat({"ButtonConnect"}).ToArray()), Sub(e) Assert.False(e))

        SelectSerialPort()
        Assert.True(Ui(Function() DirectCast(Find("RadioButtonSerial"), RadioButton).Checked))
        ' Selecting a port alone checks Serial and enables Connect.
        Assert.True(Enabled({"ButtonConnect"})(0))
    End Sub

    <Fact>
    Public Sub ConnectIsRefusedWithoutAPortOrADevice()
        OpenForm()
        Click("RadioButtonEthernet")
        ' Confirming Connect became enabled shows the later refusal comes from the missing port,
        ' not a disabled button.
        WaitFor(Function() Enabled({"ButtonConnect"})(0), "for Ethernet to enable Connect")
        Click("RadioButtonSerial")
        Click("ButtonConnect")
        Assert.Equal("Please select a serial port", CloseMessageBox())

        ' Nothing answers on the far end of the cable.
        SelectSerialPort()
        Click("ButtonConnect")
        ' A failed open raises two boxes in turn: the result code first, then the general failure.
        Assert.StartsWith("Open device result code is", CloseMessageBox())
        Assert.Equal("Unable to connect to isoLynx", CloseMessageBox())
        ' find lists this process's descriptors that resolve to the pty link; empty output means
        ' the failed connect left the port closed.
        Dim openOnPort As Process = Start("find", $"-L /proc/{Process.GetCurrentProcess().Id}/fd -samefile {serialPort}")
        Assert.Equal("", openOnPort.StandardOutput.ReadToEnd())
        Assert.All(Enabled(ConnectionControls), Sub(e) Assert.True(e))
    End Sub

    <Fact>
    Public Sub ConnectsOverEthernetAndShowsTheRevisions()
        ConnectOverEthernet()
        Assert.Equal({"SYS-2.10", "ETH-1.04", "DIG-3.01"}, Revisions())
        Assert.All(Enabled(ConnectionControls), Sub(e) Assert.False(e))
        Assert.All(Enabled(DeviceControls), Sub(e) Assert.True(e))
    End Sub

    <Fact>
    Public Sub ConnectsOverTheSerialPortToUnit31()
        StartDevice(folder & "/device", 31)
        Connect(AddressOf SelectSerialPort)
        Assert.Equal({"SYS-2.10", "Unable to read", "DIG-3.01"}, Revisions())
        Assert.All(Enabled(DeviceControls), Sub(e) Assert.True(e))
    End Sub

    <Fact>
    Public Sub ShowsTemperaturePotentiometerAndChannel0()
        ConnectOverEthernet()
        Assert.Equal({"49.99", "500.0", "1"}, {Text("TextBoxTemperature"), Text("TextBoxPotInput"), Text("TextBoxDChan0")})
    End Sub

    <Fact>
    Public Sub MovingTheScrollBarWritesTheVoltageOut()
        ConnectOverEthernet()
        ' Setting Value on the UI thread must make the form write 1638 counts to analog 0-0 and
        ' show 1.00.
        Act(Sub() DirectCast(Find("HScrollBarVOut"), HScrollBar).Value = 1638)
        WaitFor(Function() Served("write analog 0-0: 1638"), "for the write")
        Assert.Equal("1.00", Text("TextBoxVOut"))
    End Sub

    <Fact>
    Public Sub SwitchesAndBlinksChannel1()
        ConnectOverEthernet()
        Click("ButtonDChan1Change")
        WaitFor(Function() Channel1Writes().SequenceEqual({1}), "for Turn On")
        Assert.Equal("Turn Off", Text("ButtonDChan1Change"))
        Click("ButtonDChan1Change")
        WaitFor(Function() Channel1Writes().SequenceEqual({1, 0}), "for Turn Off")
        Assert.Equal("Turn On", Text("ButtonDChan1Change"))

        Click("ButtonDChan1Blink")
        ' Five writes means the two manual switches plus at least three blink levels.
        WaitFor(Function() Channel1Writes().Length >= 5, "for three blinks")
        ' While blinking, the switch button is disabled and the blink button reads Stop.
        Assert.Equal({False, "Stop"}, {Enabled({"ButtonDChan1Change"})(0), Text("ButtonDChan1Blink")})
        Click("ButtonDChan1Blink")
        ' Skip(2) drops the manual writes; the blinks must alternate from 1, so five blinks give
        ' 1,0,1,0,1.
        Dim blinks As Integer() = Channel1Writes().Skip(2).ToArray()
        Assert.Equal(Enumerable.Range(0, blinks.Length).Select(Function(i) (i + 1) Mod 2), blinks)
        ' Once blinking stops, the switch caption must match the last level written.
        WaitFor(Function() Text("ButtonDChan1Change") = If(Channel1Writes().Last() = 1, "Turn Off", "Turn On"), "for the caption of the last level")
        Assert.Equal({True, "Blink"}, {Enabled({"ButtonDChan1Change"})(0), Text("ButtonDChan1Blink")})
    End Sub

    <Fact>
    Public Sub CloseClosesTheWindowTheDeviceAndThePort()
        ConnectOverEthernet()
        ' Handles are read from the form's private fields before the window closes.
        Dim handleValues As Integer() = {"hDevice", "hPort"}.Select(Function(n) CInt(GetType(isoLynxDemoForm).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form))).ToArray()
        Click("ButtonClose")
        Assert.True(uiThread.Join(10000), "the window did not close")
        ' Closing the handles again must fail with a nonzero code, showing the form already closed
        ' them.
        Assert.NotEqual(0, isoLynx.slxCloseDev(handleValues(0)))
        Assert.NotEqual(0, isoLynx.slxClosePort(handleValues(1)))
        WaitFor(Function() Served("client gone"), "for the stand-in to see the port close")
    End Sub
End Class
