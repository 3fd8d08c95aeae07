Imports System.IO
Imports System.ServiceModel
Imports WeldeZo.CYNOLORFirmwareServices
Imports Xunit

''' <summary>
''' The firmware web service calls of MainWindow, through VPFirmwareServiceSoapClient against the
''' service stand-in serving a folder that the test writes.
''' </summary>
Public Class FirmwareServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own random folder and its own service process.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly service As Process

    Public Sub New()
        Dim device = Directory.CreateDirectory(Path.Combine(folder, "Capacitance Manometer")).FullName
        ' As text, "1.10.0" sorts before "1.2.0", but as a version it sorts after. The expected
        ' order therefore shows that sorting goes by version.
        For Each version In {"1.2.0", "1.10.0", "2.0.1"}
            ' The third byte is the version string's length, so "1.10.0" gives {1, 2, 6}.
            File.WriteAllBytes(Path.Combine(device, version & ".hex"), {1, 2, CByte(version.Length)})
            File.WriteAllText(Path.Combine(device, version & ".txt"), "Notes of " & version)
        Next
        ' The test's own configuration file is passed, so the service listens on the port of the
        ' endpoint that the client reads.
        service = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FirmwareService.exe")}"" ""{folder}"" ""{AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The service prints this line only after its listener has started. Reading it keeps the
        ' first request from arriving before the service can answer.
        service.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The service loops forever and never exits on its own, so it has to be killed.
        service.Kill()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Async Function VersionsComeNewestFirstWithTheNotesOfNewerOnes() As Task
        Using client As New VPFirmwareServiceSoapClient
            Dim versions = (Await client.GetFirmwareVersionsAsync("Capacitance Manometer")).Body.GetFirmwareVersionsResult.ToList
            Assert.Equal({"2.0.1", "1.10.0", "1.2.0"}, versions)
            ' The versions newer than 1.2.0 are 2.0.1 and 1.10.0, and their notes come newest
            ' first.
            Dim notes = (Await client.GetVersionInformationAsync("Capacitance Manometer", "1.2.0")).Body.GetVersionInformationResult.ToArray
            Assert.Equal({"Notes of 2.0.1", "Notes of 1.10.0"}, notes)
        End Using
    End Function

    <Fact>
    Public Async Function DownloadGivesTheFileBytes() As Task
        Using client As New VPFirmwareServiceSoapClient
            Dim result = Await client.GetFileAsync("Capacitance Manometer", "1.10.0")
            Assert.Equal(New Byte() {1, 2, 6}, result.Body.GetFileResult)
        End Using
    End Function

    <Fact>
    Public Async Function UnknownDeviceHasNoVersionsAndUnknownVersionFails() As Task
        Using client As New VPFirmwareServiceSoapClient
            Assert.Empty((Await client.GetFirmwareVersionsAsync("Unknown Device")).Body.GetFirmwareVersionsResult)
            ' No 9.9.9.hex exists, so ReadAllBytes throws in the service. The service then replies
            ' with a SOAP fault and status 500.
            Await Assert.ThrowsAsync(Of FaultException)(Function() client.GetFileAsync("Capacitance Manometer", "9.9.9"))
        End Using
    End Function
End Class
