Imports System.IO
Imports Xunit

''' <summary>
''' The device types and the port scan that the main window runs when it loads, with stand-in devices
''' on serial ports of this machine.
''' </summary>
Public Class DeviceScannerTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, but Metadata outlives the instance. Clearing it
    ''' before loading makes each test see exactly the entries of the file.
    ''' </summary>
    Public Sub New()
        DeviceScanner.Metadata.Clear()
        ' The path is relative to the current directory, which ProgramExecutionManagerTests
        ' changes and then restores in its Dispose.
        DeviceScanner.LoadSettings("Scripts/ScriptConfig.xml")
    End Sub

    <Fact>
    Public Sub ShippedSettingsHoldTheCapacitanceManometer()
        Dim manometer = DeviceScanner.Metadata("Capacitance Manometer")
        Assert.Equal("CYNOLOR CAPMAN", manometer.IDNString)
        Assert.True(manometer.Restart)
        Assert.True(File.Exists(Path.Combine("Scripts", manometer.Script)))
        Assert.Equal(115200, manometer.PortSettings.BaudRate)
        Assert.Equal("standardprocedure", manometer.Settings.Attribute("WizardName").Value)
    End Sub

    <Fact>
    Public Async Function ScanListsEachDeviceOfAKnownTypeWithItsVersion() As Task
        Using first As New StandInDevice("/dev/ttyUSB0", "CYNOLOR CAPMAN", "FW 2.10.3"),
              unreadable As New StandInDevice("/dev/ttyUSB1", "CYNOLOR CAPMAN", "unknown"),
              other As New StandInDevice("/dev/ttyUSB2", "OTHER MAKER", "1.0.0")
            Dim devices = Await DeviceScanner.SearchForDevicesAsync()

            ' "FW 2.10.3" yields 2.10.3, "unknown" yields 0.0.0, and the OTHER MAKER device
            ' matches no type, so it is not listed. Sorting makes the check independent of the
            ' order in which ports are scanned.
            Assert.Equal({"/dev/ttyUSB0 2.10.3", "/dev/ttyUSB1 0.0.0"},
                         devices.Select(Function(d) $"{d.COM} {d.Version}").OrderBy(Function(d) d))
        End Using
    End Function

    <Fact>
    Public Sub OpenPortTalksToTheDeviceAsProgramSerialNumberDoes()
        Using manometer As New StandInDevice("/dev/ttyUSB0", "CYNOLOR CAPMAN", "2.10.3")
            ' The DeviceInformation is built directly rather than by a scan, so OpenPort has only
            ' the metadata's port settings to go on.
            Dim found As New DeviceInformation(DeviceScanner.Metadata("Capacitance Manometer"), "/dev/ttyUSB0", "2.10.3")
            Using port = DeviceScanner.OpenPort(found)
                Assert.Equal(115200, port.BaudRate)
                port.WriteLine("setsn 4021")
                ' setsn answers with a prompt line, which must be read before the next command.
                ' Otherwise the next ReadLine would return the prompt and not the number.
                port.ReadLine()
                port.WriteLine("sn")
                Assert.Equal("4021", port.ReadLine())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RemoveDeviceRaisesDisconnectedOnlyForAListedDevice()
        Dim listed As New DeviceInformation(DeviceScanner.Metadata("Capacitance Manometer"), "/dev/ttyUSB0", "1.0.0")
        Dim disconnected As New List(Of DeviceInformation)
        ' The delegate is kept in a variable so that RemoveHandler detaches the same one.
        Dim handler As DeviceScanner.DeviceDisconnectedEventHandler = AddressOf disconnected.Add
        DeviceScanner.Devices.Clear()
        DeviceScanner.Devices.Add(listed)
        AddHandler DeviceScanner.DeviceDisconnected, handler
        Try
            Assert.True(DeviceScanner.RemoveDevice(listed))
            ' Once the device is no longer listed, removal returns False and raises nothing, so
            ' exactly one event is expected.
            Assert.False(DeviceScanner.RemoveDevice(listed))
        Finally
            ' Detaching in Finally keeps this handler off the shared event even when an assertion
            ' fails.
            RemoveHandler DeviceScanner.DeviceDisconnected, handler
        End Try
        Assert.Equal({listed}, disconnected)
    End Sub
End Class
