Imports System.IO
Imports Xunit

''' <summary>
''' Running a device's script as "Update Firmware" and the wizards do, with its output piped into the
''' program's console writer.
''' </summary>
Public Class ProgramExecutionManagerTests
    Implements IDisposable

    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly previousFolder As String = Directory.GetCurrentDirectory()
    Private ReadOnly console As New StringWriter

    Public Sub New()
        ' The redirection is set again in each test's constructor, so each test reads only its own
        ' output.
        ProgramExecutionManager.SetRedirectionSource(console)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The current directory is restored first, because the first test makes it a subfolder of
        ' the folder being deleted.
        Directory.SetCurrentDirectory(previousFolder)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Async Function ScriptFromScriptsFolderSeesItsVariablesAndGivesItsExitCode() As Task
        Dim script = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "Scripts")).FullName, "flash.sh")
        ' The script writes one line to standard output and one to standard error, and it exits
        ' with CODE. Both lines must reach the console writer.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""to $COMPORT in $(pwd)""" & vbLf & "echo ""no $FIRMWAREPATH"" >&2" & vbLf & "exit $CODE" & vbLf)
        ' Without the execute bit the script could not be run directly.
        Process.Start("chmod", $"+x ""{script}""").WaitForExit()
        Directory.SetCurrentDirectory(folder)

        Dim codes As New List(Of Integer)
        For Each code In {"0", "3"}
            Dim variables As New Dictionary(Of String, String) From {{"COMPORT", "/dev/ttyUSB0"}, {"FIRMWAREPATH", "/tmp/x.hex"}, {"CODE", code}}
            ' Only the file name is passed. The assertion on $(pwd) shows that the script is found
            ' in, and run from, the Scripts folder under the current directory.
            codes.Add(Await ProgramExecutionManager.RunScriptApplicationAsync("flash.sh", variables))
        Next

        Assert.Equal({0, 3}, codes)
        Assert.Contains($"to /dev/ttyUSB0 in {Path.Combine(folder, "Scripts")}", console.ToString())
        Assert.Contains("no /tmp/x.hex", console.ToString())
    End Function

    <Fact>
    Public Async Function PipeHandsOnAllThatAProcessWritesJustBeforeItExits() As Task
        ' The 300003 bytes of output are more than a pipe buffer holds, and they are written just
        ' before the process exits.
        Dim exitCode = Await ProgramExecutionManager.StartApplicationAsync("sh", "-c ""head -c 300000 /dev/zero | tr '\0' x; echo END""")

        Assert.Equal(0, exitCode)
        ' The check is exact equality, so any lost, repeated or extra output fails it.
        Assert.Equal(New String("x"c, 300000) & "END" & vbLf, console.ToString())
    End Function
End Class
