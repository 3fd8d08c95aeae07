''' <summary>
''' The serial port parameters a device type talks with.
''' </summary>
Public Interface IPortSetting
    Property BaudRate As Integer
    Property DataBits As Integer
    Property StopBits As IO.Ports.StopBits
    Property Parity As IO.Ports.Parity
    Property Handshake As IO.Ports.Handshake
End Interface
