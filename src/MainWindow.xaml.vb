Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Xml.Linq
Imports WeldeZo.CYNOLORFirmwareServices

Class MainWindow

    Private VersionInformation As New Dictionary(Of String, List(Of String))
    ' On page loaded
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        ' Setup the console window
        Dim redirector As ConsoleWrapper = New ConsoleWrapper(consoleWindow)
        Me.Title = Me.Title & " " & Assembly.GetExecutingAssembly.GetName.Version.ToString
        Console.SetOut(redirector)

        ' Setup the execution manager to a specific console window
        ProgramExecutionManager.SetRedirectionSource(redirector)

        ' Load settings and get devices connected
        DeviceScanner.LoadSettings("Scripts/ScriptConfig.xml")
        WizardFactory.InitializeCreator("commandvalve", New GenericWindowsFormsCreator(Of CommandValveForm))
        WizardFactory.InitializeCreator("standardprocedure", New GenericWPFWizardCreator(Of StandardProcedure))
        DoSearch()

        ' Attach the disconnect event
        AddHandler DeviceScanner.DeviceDisconnected, AddressOf OnDisconnect
    End Sub

    ' Debug method: Leaving this here since it's a good indicator of the data structure
    Private Sub PopulateOptions()
        For Each DI As DeviceInformation In DeviceScanner.Devices
            Dim FriendlyName As String = DI.FriendlyName
            Dim COM As String = DI.COM

            Dim WizardName As String = DI.Metadata.Settings.Attribute("WizardName")
            Dim BootloadScript As String = DI.Metadata.Settings.Attribute("BootloadScript")
            Dim MainAppFile As String = DI.Metadata.Settings.Attribute("MainAppFile")
            If CType(DI.Metadata.Settings.Attribute("NeedsRestart"), Boolean?) Then
                Dim NeedsRestart As Boolean = Boolean.Parse(CStr(DI.Metadata.Settings.Attribute("NeedsRestart")))
            End If
        Next
    End Sub

    ' Clear the console output
    Private Sub ClearConsole()
        consoleWindow.Document.Blocks.Clear()
    End Sub

    ' Handle the listbox when an item is removed by updating the ItemsSource
    Private Sub OnDisconnect(dInformation As DeviceInformation)
        If selectDevice.ItemsSource IsNot Nothing Then
            DirectCast(selectDevice.ItemsSource, System.Collections.ObjectModel.ObservableCollection(Of DeviceInformation)).Remove(dInformation)
        End If
    End Sub

    ' Execute upon manual button being clicked on the UI
    Private Sub OnManualButtonClicked()
        Try
            Process.Start("https://www.vendor.example/files/manuals/CYNOLOR_Firmware_Update_Tool_and_Patch_Notes_User_Manual.pdf")
        Catch ex As Exception
            Console.WriteLine("Could not connect to vendor.example for the most up-to-date manual.")
        End Try
    End Sub

    ' Handles starting a new wizard
    Private Sub OnWizardStart(sender As Object, e As RoutedEventArgs)
        Dim selDevice As DeviceInformation = selectDevice.SelectedItem
        Dim wizardName As String = selDevice?.Metadata.Settings.Attribute("WizardName")?.Value
        If wizardName IsNot Nothing AndAlso WizardFactory.HasWizard(wizardName) Then
            WizardFactory.CreateWizard(wizardName, selDevice.Metadata.Settings, Me)
            Return
        End If
        WizardFactory.CreateWizard("commandvalve", DeviceScanner.Metadata("Capacitance Manometer"), Me)
    End Sub

    ' Handle clicking the "Firmware Update" button on the main window.
    Private Sub OnFirmwareUpdaterPushed()
        Dim databaseForm As New DatabaseUpdater With {.Owner = Me}
        databaseForm.Show()
        databaseForm.Focus()
    End Sub

    ' Searches for devices and updates the GUI accordingly.
    Private Async Sub DoSearch()
        IsEnabled = False
        Console.WriteLine("Scanning for CYNOLOR devices... Please wait.")
        Try
            Dim newDevices As Task(Of List(Of DeviceInformation)) = DeviceScanner.SearchForDevicesAsync()

            ' Handle when the ItemsSource is improperly set
            selectDevice.ItemsSource = Nothing
            selectDevice.SelectedItem = Nothing
            selectVersion.ItemsSource = Nothing
            selectVersion.SelectedItem = Nothing

            Dim devices As List(Of DeviceInformation) = Await newDevices
            If devices.Count > 0 Then
                Dim observableDevices As New System.Collections.ObjectModel.ObservableCollection(Of DeviceInformation)(devices)
                selectDevice.ItemsSource = observableDevices
                Console.WriteLine("************************************************")
                If devices.Count = 1 Then
                    selectDevice.SelectedIndex = 0
                End If
            Else
                Console.WriteLine("************************************************")
            End If
        Catch ex As Exception
            Console.WriteLine("An error occurred while searching for devices.")
            Console.WriteLine("************************************************")
            Return
        Finally
            IsEnabled = True
        End Try
    End Sub

    ' Handles flashing the firmware
    Private Async Sub OnFirmwareFlash()
        If selectVersion.SelectedItem IsNot Nothing And selectDevice.SelectedItem IsNot Nothing Then
            Me.IsEnabled = False

            ' Selected device information should never be nothing here as it simply cannot be nothing. The service would not obtain a list of versions for a nothing device.
            ' #Blamedev
            Dim selDevice As DeviceInformation = selectDevice.SelectedItem
            Dim deviceName As String = selDevice.FriendlyName
            Dim firmwareVersion As String = selectVersion.Text

            Dim tempFilePath As String = Path.GetTempFileName
            Dim fs As New FileStream(tempFilePath, FileMode.Create)
            ' Check to make sure the user isn't accidentally downgrading
            If IsNewer(selDevice.Version, firmwareVersion) Then
                Dim result As MsgBoxResult = MsgBox(String.Format("The version you are updating to is a downgrade from the current version of {0}, {1}. Are you sure you want to downgrade to version {2}?", deviceName, selDevice.Version, firmwareVersion), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Downgrading Version")
                If result <> MsgBoxResult.Ok Then
                    Console.WriteLine("Aborted update.")
                    Console.WriteLine("************************************************")
                    fs.Close()
                    File.Delete(tempFilePath)
                    Me.IsEnabled = True
                    Return
                End If
            End If

            Dim success As Boolean = False
            Console.WriteLine(String.Format("Attempting to access version ""{0}"" from vendor.example...", firmwareVersion))
            If Await CollectTempFile(fs, deviceName, firmwareVersion) Then
                success = True
                Console.WriteLine("File successfully acquired, attempting to update your device...")
                fs.Close()
            End If

            If success Then
                Try
                    ' Cache some information for later when we remove the device, as it may become nothing
                    Dim needsRestart As Boolean = selDevice.NeedsRestart
                    Dim scriptParameters As New Dictionary(Of String, String) From {{"COMPORT", selDevice.COM}, {"FIRMWAREPATH", tempFilePath}, {"FIRMWAREVERSION", selDevice.Version}, {"FIRMWAREID", selDevice.IDNString}, {"FIRMWAREFN", selDevice.FriendlyName}}
                    ' Wait for the script to finish running
                    Dim exitCode As Integer = Await ProgramExecutionManager.RunScriptApplicationAsync(selDevice.Metadata.Script, scriptParameters, "")
                    If exitCode = 0 Then
                        If needsRestart Then
                            MsgBox("Your device was successfully updated. Please restart (power cycle) your device.")
                        Else
                            MsgBox("Your device was successfully updated and ready to use!")
                        End If
                    Else
                        ' An error occured when running the script, abort the update.
                        MsgBox("Device failed to update! Check log for more details!", MsgBoxStyle.Critical)
                    End If
                Catch ex As Exception
                    Console.WriteLine(String.Format("An error occured while updating {0}." & vbCrLf & "Error {1}", selDevice.FriendlyName, ex.Message))
                End Try

                ' Remove the device from the choices since it has been updated.
                DeviceScanner.RemoveDevice(selDevice)
            Else
                fs.Close()
                Console.WriteLine(String.Format("The file was not able to be collected, check your internet connection and try again."))
            End If


            Try
                File.Delete(tempFilePath)
            Catch

            End Try

            Console.WriteLine("************************************************")
            Me.IsEnabled = True
        End If
    End Sub

    ' Collects the temp file we want to use for our bootload, does error checking.
    Private Async Function CollectTempFile(tempFile As FileStream, folderName As String, filename As String) As Task(Of Boolean)
        Try
            Using WebServiceConnector As New VPFirmwareServiceSoapClient
                Dim result As GetFileResponse = Await WebServiceConnector.GetFileAsync(folderName, filename)
                Dim fileData As Byte() = result.Body.GetFileResult
                tempFile.Write(fileData, 0, fileData.Length)
            End Using
            Return True
        Catch ex As Exception
            Console.WriteLine(String.Format("Failed to collect file due to the following unhandled exception: {0}", ex.Message))
        End Try
        Return False
    End Function

    ' Compares versions such as 10.0.0 and 9.5.0 number by number; versions that are not numbers
    ' compare as text.
    Private Shared Function IsNewer(first As String, second As String) As Boolean
        Dim firstNumbers As Version = Nothing, secondNumbers As Version = Nothing
        If Version.TryParse(first, firstNumbers) AndAlso Version.TryParse(second, secondNumbers) Then
            Return firstNumbers > secondNumbers
        End If
        Return first > second
    End Function

    ' Collects version information for the selected device asynchronously
    Public Async Sub CollectVersionData() Handles selectDevice.SelectionChanged
        If selectDevice.SelectedItem Is Nothing Then
            selectVersion.SelectedItem = Nothing
            selectVersion.ItemsSource = Nothing
            Return
        End If
        Me.IsEnabled = False

        ' Get the name of the device and collect the versions for the device
        Dim deviceName As String = DirectCast(selectDevice.SelectedItem, DeviceInformation).FriendlyName
        Dim versions As List(Of String)
        Try
            If Not VersionInformation.ContainsKey(deviceName) Then
                Console.WriteLine(String.Format("Retrieving version information from vendor.example for {0}. Please wait...", deviceName))
                ' Connect to the web service
                Using WebServiceConnector As New VPFirmwareServiceSoapClient
                    ' Make an async call and wait for a response
                    Dim versionPacket = Await WebServiceConnector.GetFirmwareVersionsAsync(deviceName)
                    versions = versionPacket.Body.GetFirmwareVersionsResult.ToList

                End Using
                ' Insert into the dictionary since we haven't gotten this data before.
                VersionInformation(deviceName) = versions
                Console.WriteLine(String.Format("Successfully retrieved version data for {0}.", deviceName))
                Console.WriteLine("************************************************")
            Else
                versions = Me.VersionInformation(deviceName)
            End If
        Catch ex As Exception
            ' Failed to find the version information
            Console.WriteLine("Failed to get version information from vendor.example. Please check your internet connection and try again.")
            Console.WriteLine("************************************************")
            versions = New List(Of String)
        End Try
        selectVersion.ItemsSource = versions

        If versions.Count > 0 Then
            Dim firmwareRecord = DirectCast(selectDevice.SelectedItem, DeviceInformation)
            If IsNewer(versions(0), firmwareRecord.Version) Then
                selectVersion.SelectedItem = versions(0)
                Dim patchNotes As String() = {}
                Try
                    ' Attempt to connect and get the version information.
                    Using WebServiceConnector As New VPFirmwareServiceSoapClient
                        Dim versionPacket = Await WebServiceConnector.GetVersionInformationAsync(selectDevice.SelectedItem.FriendlyName, firmwareRecord.Version)
                        patchNotes = versionPacket.Body.GetVersionInformationResult.ToArray
                    End Using
                    Dim start As Integer = 0
                    ' Show that a newer version is available and write the patch notes.
                    Console.WriteLine(String.Format("A newer version of firmware ({0}) is available and has been selected for you.", versions(0)))
                    Console.WriteLine("************************************************")

                    Do While start < patchNotes.Length
                        Console.WriteLine(String.Format("{0} Version {1} Patch Notes:", deviceName, versions(start)))
                        Console.WriteLine(patchNotes(start))
                        Console.WriteLine(String.Empty)
                        start += 1
                    Loop
                Catch ex As Exception
                    ' If the version information is not found ignore the error but let the user know that the patch notes were not found. They will need to figure those out on their own.
                    Console.WriteLine("Failed to get version notes from vendor.example. Please check your internet connection and try again.")
                End Try
                Console.WriteLine(String.Format("Press ""Update Firmware"" to proceed."))
            Else
                Console.WriteLine(String.Format("{0} is on the latest version, {1}. An update is not required!", firmwareRecord.ToString, firmwareRecord.Version))
            End If
            Console.WriteLine("************************************************")
        End If
        Me.IsEnabled = True
    End Sub

End Class
