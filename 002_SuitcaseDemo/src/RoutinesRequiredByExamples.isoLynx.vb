Namespace Global.RoutinesRequiredByExamples
    ''' <summary>
    ''' Raw entry points into the native library. Every call returns an Integer result code; 0 means
    ''' success.
    ''' </summary>
    Public Module isoLynx
        ''' <summary>
        ''' Opens a serial port by name and, on a 0 result, leaves the new port handle in phdl for
        ''' slxOpenDev and slxClosePort; Ansi marshals portName as a single-byte string.
        ''' </summary>
        Declare Ansi Function slxOpenRtuPort Lib "slxcom.dll" (ByRef phdl As Integer, ByVal portName As String, ByVal baud As Integer, ByVal parity As Integer) As Integer
        ''' <summary>
        ''' The TCP counterpart of slxOpenRtuPort, also returning a port handle through phdl; portNo
        ''' is a Short, so port numbers above 32767 do not fit.
        ''' </summary>
        Declare Ansi Function slxOpenTcpPort Lib "slxcom.dll" (ByRef phdl As Integer, ByVal hostName As String, ByVal portNo As Short) As Integer
        Declare Ansi Function slxClosePort Lib "slxcom.dll" (ByVal phdl As Integer) As Integer
        ''' <summary>
        ''' Opens unit id on an already open port handle and returns the device handle through dhdl,
        ''' which every slx200 call takes.
        ''' </summary>
        Declare Ansi Function slxOpenDev Lib "slxcom.dll" (ByRef dhdl As Integer, ByVal id As Byte, ByVal phdl As Integer) As Integer
        ''' <summary>
        ''' Closing an already closed device handle returns nonzero, which the tests rely on to show
        ''' the form released it.
        ''' </summary>
        Declare Ansi Function slxCloseDev Lib "slxcom.dll" (ByVal dhdl As Integer) As Integer
        ' The library fills revision, a buffer of revisionLength characters.
        Declare Ansi Function slx200ReadFwRev Lib "slxcom.dll" (ByVal dhdl As Integer, ByVal category As Integer, ByVal subsectionId As Integer, ByVal revision As String, ByVal revisionLength As Integer) As Integer
        ''' <summary>
        ''' Same calling shape as slx200ReadFwRev: the caller supplies a string already sized to
        ''' revisionLength characters.
        ''' </summary>
        Declare Ansi Function slx200ReadCommBrdFwRev Lib "slxcom.dll" (ByVal dhdl As Integer, ByVal category As Integer, ByVal subsectionId As Integer, ByVal revision As String, ByVal revisionLength As Integer) As Integer
        ' data is the first element of an array that holds qty values.
        Declare Ansi Function slx200ReadAnalogCounts Lib "slxcom.dll" (ByVal dhdl As Integer, ByVal type As Integer, ByVal chan As Byte, ByRef data As Short, ByVal qty As Integer) As Integer
        ''' <summary>
        ''' The write counterpart of slx200ReadAnalogCounts, sending qty Short counts starting at
        ''' data.
        ''' </summary>
        Declare Ansi Function slx200WriteAnalogCounts Lib "slxcom.dll" (ByVal dhdl As Integer, ByVal type As Integer, ByVal chan As Byte, ByRef data As Short, ByVal qty As Integer) As Integer
        ''' <summary>
        ''' Unlike the analog calls, digital data elements are Integer rather than Short.
        ''' </summary>
        Declare Ansi Function slx200ReadDigitalData Lib "slxcom.dll" (ByVal dhdl As Integer, ByVal type As Integer, ByVal chan As Byte, ByRef data As Integer, ByVal qty As Integer) As Integer
        Declare Ansi Function slx200WriteDigitalData Lib "slxcom.dll" (ByVal dhdl As Integer, ByVal type As Integer, ByVal chan As Byte, ByRef data As Integer, ByVal qty As Integer) As Integer
    End Module
End Namespace
