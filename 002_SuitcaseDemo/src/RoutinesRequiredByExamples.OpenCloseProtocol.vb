Namespace Global.RoutinesRequiredByExamples
    Public Module OpenCloseProtocol
        ' Closes the device, then the port, and returns the port's result code.
        Public Function closeProtocol(ByVal hPort As Integer, ByVal hDevice As Integer) As Integer
            isoLynx.slxCloseDev(hDevice)
            Return isoLynx.slxClosePort(hPort)
        End Function
    End Module
End Namespace
