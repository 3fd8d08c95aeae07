Imports System.IO
Imports System.IO.Ports

''' <summary>
''' Runs the stand-in device (stubs/SerialDevice) behind a pseudo-terminal linked as a serial port,
''' and powers it off and on.
''' </summary>
Friend Class StandInDevice
    Implements IDisposable

    Private ReadOnly socat As Process
    Private ReadOnly port As String
    Private ReadOnly powerOffFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New(port As String, idn As String, version As String)
        Me.port = port
        Dim device = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SerialDevice.exe")
        socat = Process.Start("socat", $"PTY,link={port},raw,echo=0 ""SYSTEM:\""mono '{device}' '{idn}' '{version}' '{powerOffFile}'\""""")
        While Not File.Exists(port)
            Threading.Thread.Sleep(50)
        End While
        ' Waits until the device answers, so that a caller's short read timeout does not count its start.
        Using probe As New SerialPort(port) With {.ReadTimeout = 10000}
            probe.Open()
            probe.WriteLine("*IDN?")
            probe.ReadLine()
        End Using
    End Sub

    Public Sub PowerOff()
        File.Create(powerOffFile).Dispose()
    End Sub

    Public Sub PowerOn()
        File.Delete(powerOffFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", socat.Id.ToString()).WaitForExit()
        socat.WaitForExit()
        File.Delete(port)
        PowerOn()
    End Sub
End Class
