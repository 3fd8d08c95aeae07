' Walks one device type through its production steps in a WPF window: flashing the bootloader and
' firmware, updating the firmware through the bootloader, writing a serial number over the serial
' port, and running automated tests. InitializeWizard must run first, because its XML attributes
' supply the scripts, the files and the friendly name used to recognise the device. While the
' window is open, DeviceScanner's events keep deviceInfo pointing at a connected device with that
' name. The serial-number and bootloader steps need deviceInfo to be set.
Imports System.Windows

Public Class StandardProcedure
    Implements IWizard
    Private fullUploadScript As String
    Private bootloaderScript As String
    Private automatedTestingDll As String
    Private bootloaderFile As String
    Private applicationFile As String
    Private uploadProgramDirections As String
    Private configureProgramDirections As String
    Private automatedTestDirections As String
    Private manualTestDirections As String
    Private additionalNotes As String
    Private COM As String = String.Empty
    Private deviceName As String
    Private deviceInfo As DeviceInformation = Nothing

    ''' <summary>
    ''' FriendlyName is required: if it is missing, Attribute returns Nothing and reading Value
    ''' throws. The other attributes are optional and become Nothing when absent.
    ''' </summary>
    Public Sub InitializeWizard(wizardArgs As Object) Implements IWizard.InitializeWizard
        Dim elem As XElement = wizardArgs
        deviceName = elem.Attribute("FriendlyName").Value
        bootloaderScript = elem.Attribute("BootloaderScript")?.Value
        fullUploadScript = elem.Attribute("FullUploadScript")?.Value
        bootloaderFile = elem.Attribute("BootloaderFile")?.Value
        applicationFile = elem.Attribute("MainAppFile")?.Value
        automatedTestingDll = elem.Attribute("AutomatedTestingDll")?.Value
    End Sub

    ''' <summary>
    ''' Sends the number typed in lotNum with setsn, then asks for it back with sn and compares the
    ''' two, so success means the device echoed the same value; for example, text 42 sends setsn 42
    ''' and expects 42 back. Negative, fractional or non-numeric text fails UInt32.TryParse before
    ''' any port is opened.
    ''' </summary>
    Private Sub UpdateSN()
        Dim newsn As UInt32
        If (UInt32.TryParse(lotNum.Text, newsn)) Then
            If (deviceInfo IsNot Nothing) Then
                Try
                    Using prt = DeviceScanner.OpenPort(deviceInfo)
                        prt.WriteLine($"setsn {newsn}")
                        prt.ReadLine() ' Discard the \r\n> message

                        prt.WriteLine("sn")
                        Dim actsn As UInt32
                        Dim readStr As String = prt.ReadLine()
                        prt.Close()
                        ' A reply that is not a number, such as an error line, is shown exactly as
                        ' received.
                        If (UInt32.TryParse(readStr, actsn)) Then
                            If (actsn = newsn) Then
                                MsgBox("Your device was successfully configured.")
                            Else
                                MsgBox($"Your device was not configured properly. Expected serial number to be {newsn} but recieved {actsn}.")
                            End If
                        Else
                            MsgBox($"Your device was not configured properly. Expected serial number to be {newsn} but recieved {readStr}.")
                        End If
                    End Using
                Catch e As Exception
                    MsgBox($"The serial number could not be programmed: {e.Message}")
                End Try
            Else
                MsgBox("Device is not connected. Please scan your computer and try again.")
            End If
        Else
            MsgBox("Invalid lot / serial number. Please use a positive integer.")
        End If
    End Sub

    ''' <summary>
    ''' Only a device whose friendly name matches this wizard's device type is tracked; a later
    ''' match replaces an earlier one.
    ''' </summary>
    Private Sub HandleDeviceAdd(devInfo As DeviceInformation)
        If (devInfo.FriendlyName = deviceName) Then
            deviceInfo = devInfo
        End If
    End Sub
    ''' <summary>
    ''' Clears tracking when any device with this friendly name disconnects, whatever its COM port.
    ''' </summary>
    Private Sub HandleDeviceRemove(devInfo As DeviceInformation)
        If (devInfo.FriendlyName = deviceName) Then
            deviceInfo = Nothing
        End If
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Scan for all devices after starting. If one already exists, set its comport
        For Each dev In DeviceScanner.Devices
            If (dev.FriendlyName = deviceName) Then
                deviceInfo = dev
            End If
        Next

        ' Subscribed after the initial scan; Window_Closed removes these same handlers so the
        ' scanner stops calling into a closed window.
        AddHandler DeviceScanner.DeviceLocated, AddressOf HandleDeviceAdd
        AddHandler DeviceScanner.DeviceDisconnected, AddressOf HandleDeviceRemove
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)
        RemoveHandler DeviceScanner.DeviceDisconnected, AddressOf HandleDeviceRemove
        RemoveHandler DeviceScanner.DeviceLocated, AddressOf HandleDeviceAdd
    End Sub

    Private Async Sub FullUploadClick(sender As Object, e As RoutedEventArgs)

        ' Unlike the bootloader update, this step runs without a tracked device and passes both
        ' image paths to the script.
        Dim scriptArgs = New Dictionary(Of String, String)
        scriptArgs.Item("BOOTLOADERPATH") = bootloaderFile
        scriptArgs.Item("FIRMWAREPATH") = applicationFile
        scriptArgs.Item("FIRMWAREFN") = deviceName

        ' Disabling the window blocks other clicks during the upload; each branch below enables it
        ' again.
        IsEnabled = False

        If (Await ProgramExecutionManager.RunScriptApplicationAsync(fullUploadScript, scriptArgs, "") = 0) Then
            Console.WriteLine("Successfully uploaded the bootloader and application.")
            ' Waits 200 ms, then rescans. deviceInfo is set only at load or by the DeviceLocated
            ' handler, so the check below depends on the rescan reporting the device.
            Await Task.Delay(200)

            Await DeviceScanner.SearchForDevicesAsync()

            If (deviceInfo Is Nothing) Then
                Console.WriteLine($"Failed to find {deviceName} after uploading the software!!!")
                MsgBox("Failed to complete the operation. See logs for details.", MsgBoxStyle.Critical)
            End If
            IsEnabled = True
        Else
            Console.WriteLine("Failed uploading the bootloader.")
            MsgBox("Failed to complete the operation. See logs for details.", MsgBoxStyle.Critical)
            IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while no matching device is tracked. Only the application image is passed,
    ''' without BOOTLOADERPATH.
    ''' </summary>
    Private Async Sub BootloadUpdateClick(sender As Object, e As RoutedEventArgs)
        If deviceInfo Is Nothing Then
            Return
        End If

        Dim scriptArgs = New Dictionary(Of String, String)
        scriptArgs.Item("FIRMWAREPATH") = applicationFile
        scriptArgs.Item("FIRMWAREFN") = deviceName

        IsEnabled = False

        If (Await ProgramExecutionManager.RunScriptApplicationAsync(bootloaderScript, scriptArgs, "") = 0) Then
            Console.WriteLine("Successfully uploaded the application.")
        Else
            Console.WriteLine("Failed uploading the bootloader.")
            MsgBox("Failed to complete the operation. See logs for details.", MsgBoxStyle.Critical)
        End If

        IsEnabled = True
    End Sub

    ''' <summary>
    ''' Runs dotnet test on the configured test assembly and reports a pass only when the exit code
    ''' is 0.
    ''' </summary>
    Private Async Sub RunTests()

        ' The doubled quotes keep the device type's test assembly, whose path may contain spaces,
        ' together as a single argument to dotnet test.
        Dim dllpath = $"""{automatedTestingDll}"""
        If (Await ProgramExecutionManager.StartApplicationAsync("dotnet", $"test {dllpath}") = 0) Then
            MsgBox("Your device passed all automated tests!")
        Else
            MsgBox("Your device FAILED some tests. Please check the output for more information.")
        End If

    End Sub

End Class
