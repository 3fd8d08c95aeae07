' Finds instrument devices on the serial ports by probing each port with the connection profiles
' read from an XML settings file. LoadSettings must fill Metadata first, because every probe and
' every opened port takes its line settings from those entries. SearchForDevicesAsync runs the
' blocking scan on a worker thread, refills the shared Devices list, then raises DeviceLocated for
' each entry. Callers use OpenPort to talk to a found device and RemoveDevice to drop it.
Imports System.IO.Ports
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Module DeviceScanner

#Region "Properties"

    ''' <summary>
    ''' Holds the devices from the most recent scan; SearchForDevices clears it before probing.
    ''' </summary>
    Public Property Devices As New List(Of DeviceInformation)

    ''' <summary>
    ''' Keyed by FriendlyName, so two settings entries with the same name cannot both be held.
    ''' </summary>
    Public Property Metadata As New Dictionary(Of String, DeviceMetadata)

#End Region

#Region "LoadSettings"

    Sub LoadSettings(filename As String)
        Dim xdoc = XDocument.Load(filename)

        ' Each child of the root element becomes one profile.
        For Each node In xdoc.Root.Elements
            Dim xser As New Serialization.XmlSerializer(GetType(DeviceMetadata))
            Dim newDevice As DeviceMetadata

            newDevice = CType(xser.Deserialize(node.CreateReader), DeviceMetadata)
            ' Keeps the raw XML element, so later code can read fields the serializer does not
            ' map.
            newDevice.Settings = node

            ' Dictionary.Add throws on a duplicate FriendlyName, which stops loading the remaining
            ' entries.
            Metadata.Add(newDevice.FriendlyName, newDevice)
        Next
    End Sub

#End Region

#Region "Remove Device"

    Function RemoveDevice(dInfo As DeviceInformation) As Boolean
        ' The event fires only when the device was actually in the list.
        If Devices.Remove(dInfo) Then
            RaiseEvent DeviceDisconnected(dInfo)
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Search for Devices"

    Private Function SearchForDeviceOnPort(port As String) As DeviceInformation
        Using SPort As New SerialPort
            SPort.ReadTimeout = 1000
            SPort.WriteTimeout = 1000

            ' Tries each profile on the port until one answers with its IDN string.
            For Each meta In Metadata.Values

                SPort.PortName = port
                SPort.BaudRate = meta.PortSettings.BaudRate
                SPort.DataBits = meta.PortSettings.DataBits
                SPort.StopBits = meta.PortSettings.StopBits
                SPort.Parity = meta.PortSettings.Parity
                SPort.Handshake = meta.PortSettings.Handshake

                ' Open sits outside the Try, so a failure here ends this port's probe and goes to
                ' the handler in SearchForDevices.
                SPort.Open()

                Try
                    SPort.WriteLine("*IDN?")
                    Dim data = SPort.ReadLine().TrimEnd

                    ' Only an exact match after trimming trailing whitespace and line endings
                    ' counts as this profile's device.
                    If data = meta.IDNString Then
                        SPort.WriteLine("version")
                        data = SPort.ReadLine().TrimEnd
                        ' Extracts the first dotted triple of one or two digits each, so a reply
                        ' of "FW 1.12.3 rev" gives "1.12.3".
                        Dim pattern = "\d{1,2}\.\d{1,2}\.\d{1,2}"

                        If Not Regex.IsMatch(data, pattern) Then
                            data = "0.0.0"
                            Console.WriteLine($"Could not read the version information on this {meta.FriendlyName}.")
                        Else
                            data = Regex.Match(data, pattern).Value
                        End If

                        Return New DeviceInformation(meta, port, data)
                    End If
                Catch ex As TimeoutException

                Finally
                    ' A timed-out reply only skips this profile; the port is closed so the next
                    ' profile can reopen it with other settings.
                    SPort.Close()
                End Try
            Next
        End Using

        Return Nothing
    End Function

    Private Sub SearchForDevices()
        Devices.Clear()
        Dim availablePorts = SerialPort.GetPortNames()

        For Each port In availablePorts
            Try
                ' Returns Nothing when no profile matched.
                Dim Device = SearchForDeviceOnPort(port)

                If Device IsNot Nothing Then
                    Devices.Add(Device)

                    Console.WriteLine($"Added ""{Device.FriendlyName}"" on {Device.COM}.")
                Else
                    Console.WriteLine($"No CYNOLOR devices detected on {port}.")
                End If
            Catch ex As UnauthorizedAccessException
                Console.WriteLine($"{port} is currently in use. Skipped.")
            Catch ex As Exception
                Console.WriteLine($"{port} had an unknown error occur. Skipped.")
            End Try
        Next

        Console.WriteLine("Scan complete.")
    End Sub

    Private Sub SpoofADevice()
        Devices.Clear()
        Devices.Add(New DeviceInformation(Metadata.Values(0), "Virtual", "1.0.0"))
    End Sub

#End Region

#Region "Open Port"

    ''' <summary>
    ''' The caller owns the returned open port and must close it, and Open can throw if the port is
    ''' busy or gone.
    ''' </summary>
    Public Function OpenPort(device As DeviceInformation) As SerialPort
        Dim myPort As New SerialPort

        myPort.ReadTimeout = 1000
        myPort.WriteTimeout = 1000

        Dim meta = device.Metadata

        myPort.PortName = device.COM
        myPort.BaudRate = meta.PortSettings.BaudRate
        myPort.DataBits = meta.PortSettings.DataBits
        myPort.StopBits = meta.PortSettings.StopBits
        myPort.Parity = meta.PortSettings.Parity
        myPort.Handshake = meta.PortSettings.Handshake

        myPort.Open()

        Return myPort
    End Function

#End Region

#Region "Events"

    Public Event DeviceLocated(data As DeviceInformation)
    Public Event DeviceDisconnected(data As DeviceInformation)

#End Region

#Region "Asynchronous Device Scan"

    ''' <summary>
    ''' Compiles a list of all the devices connected to the system.
    ''' </summary>
    Public Async Function SearchForDevicesAsync() As Task(Of List(Of DeviceInformation))
        ' searches for all the devices on different serial ports
        Await Task.Run(Sub() SearchForDevices())

        ' Raised on the calling context after the worker finishes, not during the scan.
        For Each dev In Devices
            RaiseEvent DeviceLocated(dev)
        Next

        Return Devices
    End Function

#End Region

End Module
