' A Windows Forms demo that connects to an isoLynx device over TCP or a serial port, shows its
' firmware revisions, and then polls its I/O every 500 ms. Connecting runs openProtocol, then
' ReadFirmwareRevisionInfo, then enables the I/O controls and starts the timer. Each timer tick
' reads the analog inputs and writes the analog output when the scrollbar has moved. It also
' toggles the LED while blinking is on, then reads the digital input. Every device call goes
' through the shared hPort/hDevice handles, and closing the form stops the timer before those
' handles are released.
Imports RoutinesRequiredByExamples.isoLynx
Imports RoutinesRequiredByExamples.OpenCloseProtocol

Public Class isoLynxDemoForm
    ''' <summary>
    ''' Set only after both the connection and the first firmware read succeed; FormClosing calls
    ''' closeProtocol only when this is True.
    ''' </summary>
    Dim isoLynxConnected As Boolean = False
    ''' <summary>
    ''' Filled ByRef by openProtocol and used by every later device call.
    ''' </summary>
    Dim hPort As Integer
    Dim hDevice As Integer
    Dim blinkLEDenabled As Boolean = False
    Dim aTimer As New System.Timers.Timer
    ''' <summary>
    ''' Starts outside the scrollbar's range of -16384..16383, so the first timer tick always sees a
    ''' change and writes the current output value.
    ''' </summary>
    Dim lastScrollbarValue As Integer = 100000
    ''' <summary>
    ''' Last value BlinkLED wrote to the LED: 0 or 1. When blinking stops, it decides the text on
    ''' the manual on/off button.
    ''' </summary>
    Dim LEDstatus As Short = 0

    Private Sub isoLynxDemoForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'enumerate the serial ports
        Dim sp As String
        For Each sp In My.Computer.Ports.SerialPortNames
            ListBoxSerialPorts.Items.Add(sp)
        Next

        'add help text
        TextBoxSerialSpeedHelp.Text = "(Although isoLynx accepts serial baud rates up to 115K, this demo is fixed at 19.2K.)"

        'scrollbar setup
        HScrollBarVOut.SmallChange = 164
        ' A WinForms scrollbar's highest reachable Value is Maximum - LargeChange + 1, so Maximum
        ' is padded by LargeChange - 1. For example, 16383 + 1638 - 1 = 18020, and 18020 - 1638 +
        ' 1 = 16383.
        HScrollBarVOut.LargeChange = 1638
        HScrollBarVOut.Minimum = -16384 ' -10 V 
        HScrollBarVOut.Maximum = 16383 + HScrollBarVOut.LargeChange - 1

        'disable  until connected
        HScrollBarVOut.Enabled = False
        TextBoxVOut.Enabled = False
        TextBoxTemperature.Enabled = False
        TextBoxPotInput.Enabled = False
        TextBoxDChan0.Enabled = False
        ButtonDChan1Change.Enabled = False
        ButtonDChan1Blink.Enabled = False
        ' Enabled once a transport is chosen, either by the Ethernet radio button or by selecting
        ' a serial port.
        ButtonConnect.Enabled = False

    End Sub

    Private Sub isoLynxDemoForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stop the 500 ms reads and writes before the handles they use are closed.
        aTimer.Dispose()
        If isoLynxConnected Then
            ' The handles are valid only after a successful connect.
            closeProtocol(hPort, hDevice)
        End If
    End Sub
    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Raises FormClosing, which does the cleanup.
        Me.Close()
    End Sub

    Private Sub RadioButtonEthernet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonEthernet.CheckedChanged
        ButtonConnect.Enabled = True
    End Sub

    Private Sub ListBoxSerialPorts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxSerialPorts.SelectedIndexChanged
        RadioButtonSerial.Checked = True
        ButtonConnect.Enabled = True
    End Sub

    Private Sub ButtonConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConnect.Click
        'check for errors
        If (Not RadioButtonEthernet.Checked) And (Not RadioButtonSerial.Checked) Then
            MsgBox("Please select Ethernet or Serial")
            Exit Sub
        End If

        If (RadioButtonSerial.Checked) And (ListBoxSerialPorts.SelectedIndex = -1) Then
            MsgBox("Please select a serial port")
            Exit Sub
        End If

        ' openProtocol already reports which step failed; a nonzero result leaves every control as
        ' it was, so the user can retry.
        If Not openProtocol(hPort, hDevice, RadioButtonEthernet.Checked) = 0 Then
            MsgBox("Unable to connect to isoLynx")
            Exit Sub
        End If

        ' connected: disable further IP changes 
        If Not ReadFirmwareRevisionInfo() = 0 Then
            ' On failure ReadFirmwareRevisionInfo has already closed the protocol and shown a
            ' message, so this only returns.
            Exit Sub
        End If

        RadioButtonEthernet.Enabled = False
        RadioButtonSerial.Enabled = False
        ListBoxSerialPorts.Enabled = False
        ButtonConnect.Enabled = False

        HScrollBarVOut.Enabled = True
        TextBoxVOut.Enabled = True
        TextBoxTemperature.Enabled = True
        TextBoxPotInput.Enabled = True
        TextBoxDChan0.Enabled = True
        ButtonDChan1Change.Enabled = True
        ButtonDChan1Blink.Enabled = True
        isoLynxConnected = True
        ' StartTimer adds a new Elapsed handler on each call; the Connect button is disabled
        ' above, so this runs once.
        StartTimer()

    End Sub

    Function openProtocol(ByRef hPort As Integer, ByRef hDevice As Integer, ByVal useTcp As Boolean) As Integer
        Dim retVal As Integer
        Dim devNet As Byte
        ' The serial path uses 31, and a successful TCP open replaces it with 1 before slxOpenDev.
        devNet = 31
        Dim ipAddr As String = "192.168.0.215"
        Dim portNum As Short = 502
        ' SelectedItem is Nothing when nothing is selected; comPort is only used in the serial
        ' branch, which ButtonConnect_Click guards.
        Dim comPort As String = ListBoxSerialPorts.SelectedItem
        Dim baud As Integer = 19200
        Dim parity As Integer = 2


        ' Open the com port
        If useTcp = True Then
            retVal = slxOpenTcpPort(hPort, ipAddr, portNum)
            If retVal <> 0 Then
                MsgBox("Open port result code is " & Str(retVal))
                Return 1
            Else
                devNet = 1
            End If
        Else
            retVal = slxOpenRtuPort(hPort, comPort, baud, parity)
            If retVal <> 0 Then
                MsgBox("Open port result code is " & Str(retVal))
                Return 1
            End If
        End If

        ' Open the device
        retVal = slxOpenDev(hDevice, devNet, hPort)
        If retVal <> 0 Then
            ' The port opened above is closed here so a failed device open does not keep the port
            ' handle.
            slxClosePort(hPort)
            MsgBox("Open device result code is " & Str(retVal))
            Return 1
        End If
        Return 0
    End Function


    Private Function ReadFirmwareRevisionInfo() As Integer
        Dim fwSubsecClassID As Integer
        Dim fwCategory As Integer
        Dim fwRevision As String

        ' reset fw structure to initial conditions. 
        fwCategory = 0
        ' The buffer length, 20, is taken once and passed unchanged to all three firmware reads,
        ' which reuse this string.
        fwRevision = "                    " 'twenty spaces
        fwSubsecClassID = 0
        Dim fwRevisionLength As Integer = fwRevision.Length

        ' Only this first read is fatal: it closes the connection and returns 1. The two later
        ' reads just show "Unable to read".
        If slx200ReadFwRev(hDevice, fwCategory, fwSubsecClassID, fwRevision, fwRevisionLength) <> 0 Then
            MsgBox("Unable to connect to isoLynx")
            closeProtocol(hPort, hDevice)
            Return 1
        End If
        TextBoxFWRevSystem.Text = fwRevision

        ' If network does not support this command, then this device
        ' may be isoLynxMM.  In such case, obtain system controller controllerFW rev. 
        ' At the system level, commBrd category here means same as MAIN category for isoLynx.

        If slx200ReadCommBrdFwRev(hDevice, fwCategory, fwSubsecClassID, fwRevision, fwRevisionLength) <> 0 Then
            TextBoxFWRevEthernet.Text = "Unable to read"
        Else
            TextBoxFWRevEthernet.Text = fwRevision
        End If

        ' The first read used category 0; this one uses category 1 for the digital board box, with
        ' fwSubsecClassID still 0.
        fwCategory = 1
        If slx200ReadFwRev(hDevice, fwCategory, fwSubsecClassID, fwRevision, fwRevisionLength) <> 0 Then
            TextBoxFWRevDigital.Text = "Unable to read"
        Else
            TextBoxFWRevDigital.Text = fwRevision
        End If
        Return 0
    End Function

   
    Private Sub StartTimer()
        AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
        ' timer expired every 500 msec. 
        aTimer.Interval = 500

        'Synchronise timer events with its parent isoLynxDemoForm()
        aTimer.SynchronizingObject = Me
        ' With SynchronizingObject set, Elapsed runs on the form's UI thread, so the handler can
        ' update controls directly.
        aTimer.Enabled = True
    End Sub

    ' Specify what you want to happen when the Elapsed event is raised.
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim vOut As Single
        ' disable timer to allow chance to read data. 
        aTimer.Enabled = False

        ReadAnalogData()

        If lastScrollbarValue <> HScrollBarVOut.Value Then
            'need to update isoLynx
            lastScrollbarValue = HScrollBarVOut.Value
            ' A count becomes volts by multiplying by 20/32767. For example, 16383 gives 10.00,
            ' -16384 gives -10.00 and 1638 gives about 1.00.
            vOut = lastScrollbarValue * 20.0 / 32767.0
            TextBoxVOut.Text = vOut.ToString("F2")
            'Explicitly write to the device
            WriteAnalogData()
        End If

        ' Control LED's 
        If blinkLEDenabled Then
            ' Called once per tick, so the LED changes state about every 500 ms plus the time the
            ' device calls take.
            BlinkLED()
        End If
        ' The digital input is read on every tick, whether or not anything was written.
        ReadDigitalData()


        'enable timer again. 
        aTimer.Enabled = True
    End Sub

    Public Sub ReadAnalogData()
        Dim boardAddress As UInteger = 0
        Dim panel As Byte = 1
        ' Only the first two elements are filled, because count is 2; element 0 is passed ByRef as
        ' the start of the buffer.
        Dim AnalogIOArray(10) As Short
        Dim count As UShort = 2
        Dim temperature As Single
        Dim potentiometer As Single

        ' Explicitly read device values
        Dim rv As Integer = slx200ReadAnalogCounts(hDevice, boardAddress, panel, AnalogIOArray(0), count)

        ' Convert bit value (received in variable data) to temperature in C
        ' scaling for 0 to 500 degrees C spans 0 to 10 volts on ADC.
        ' A box is left empty when the read failed.
        temperature = (AnalogIOArray(1) * 500.0 / 16384.0) - 0.0
        ' 16384 counts maps to 500.0 °C, so 8192 counts gives 250.00.
        TextBoxTemperature.Text = If(rv = 0, temperature.ToString("F2"), "")

        ' Convert bit value (received in variable data) to ohms
        potentiometer = AnalogIOArray(0) * 1000.0 / 16384.0
        ' 16384 counts maps to 1000 ohms, so 4096 counts gives 250.0.
        TextBoxPotInput.Text = If(rv = 0, potentiometer.ToString("F1"), "")
    End Sub

    Public Sub WriteAnalogData()
        Dim boardAddress As UInteger = 0
        Dim panel As Byte = 0
        Dim AnalogIOArray(10) As Short
        Dim count As UShort = 1
        Dim rv As Integer

        ' The scrollbar's reachable range of -16384..16383 fits in a Short, so this conversion
        ' cannot overflow.
        AnalogIOArray(0) = CType(HScrollBarVOut.Value, Short)

        ' Explicitly write device values
        rv = slx200WriteAnalogCounts(hDevice, boardAddress, panel, AnalogIOArray(0), count)
    End Sub

    Public Sub ReadDigitalData()
        Dim boardAddress As UInteger = 0
        Dim DigitalIOArray(10) As Integer
        Dim count As UShort = 1
        Dim panel As Byte = 0
        Dim retVal As Integer

        ' Explicitly read device value before updating
        retVal = slx200ReadDigitalData(hDevice, boardAddress, panel, DigitalIOArray(0), count)

        ' update textbox, left empty when the read failed
        TextBoxDChan0.Text = If(retVal = 0, DigitalIOArray(0).ToString, "")
    End Sub

    Private Sub BlinkLED()
        Dim boardAddress As UInteger = 0
        Dim DigitalIOArray(10) As Integer
        Dim panel As Byte = 1
        Dim count As UShort = 1
        Dim retVal As Integer


        ' Writes the opposite of the last value on each call and records it in LEDstatus, so the
        ' LED alternates between 1 and 0.
        If LEDstatus = 0 Then
            DigitalIOArray(0) = 1
            LEDstatus = 1
        Else
            DigitalIOArray(0) = 0
            LEDstatus = 0
        End If

        ' Explicitly write device value
        retVal = slx200WriteDigitalData(hDevice, boardAddress, panel, DigitalIOArray(0), count)
    End Sub

    Private Sub ButtonDChan1Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDChan1Change.Click
        Dim boardAddress As UInteger = 0
        Dim DigitalIOArray(10) As Integer
        Dim panel As Byte = 1
        Dim count As UShort = 1
        Dim retVal As Integer

        ' The button text holds the on/off state: "Turn On" writes 1 and swaps the text, and
        ' anything else writes 0.
        If ButtonDChan1Change.Text = "Turn On" Then
            DigitalIOArray(0) = 1
            ButtonDChan1Change.Text = "Turn Off"

        Else
            DigitalIOArray(0) = 0
            ButtonDChan1Change.Text = "Turn On"
        End If

        ' Explicitly write device value
        retVal = slx200WriteDigitalData(hDevice, boardAddress, panel, DigitalIOArray(0), count)
    End Sub

    Private Sub ButtonDChan1Blink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDChan1Blink.Click
        If ButtonDChan1Blink.Text = "Blink" Then
            'start blinking
            blinkLEDenabled = True
            ButtonDChan1Blink.Text = "Stop"
            ' Blinking and this button both write the same output, so manual control is blocked
            ' while blinking runs.
            ButtonDChan1Change.Enabled = False
        Else
            'stop blinking
            blinkLEDenabled = False
            ButtonDChan1Blink.Text = "Blink"
            ButtonDChan1Change.Enabled = True

            ' The text is synced to the last blink write so the next press writes the opposite.
            ' For example, LEDstatus = 1 shows "Turn Off", and pressing it writes 0.
            If LEDstatus = 0 Then
                ButtonDChan1Change.Text = "Turn On"
            Else
                ButtonDChan1Change.Text = "Turn Off"
            End If
        End If
    End Sub

End Class
