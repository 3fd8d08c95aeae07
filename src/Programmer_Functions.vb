''' <summary>
''' Module-wide mutable state: connection flag, untyped port array, command port name.
''' </summary>
Module Programmer_Functions
    Public ValveConnected As Boolean
    Public myPorts As Array
    Public CommandValvePort As String
End Module
