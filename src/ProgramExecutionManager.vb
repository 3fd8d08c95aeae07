' Starts external programs with no window and copies their standard output and error into a shared
' StringWriter, returning the exit code. SetRedirectionSource has to supply that writer before any
' start, since both pipes write into it. The public entry points build a ProcessStartInfo and pass
' it to StartApplication, which starts the process, waits for it and then disconnects the pipes.
Imports System.IO

Module ProgramExecutionManager
    Private tWriter As StringWriter
    Private Sub ParseVariables(pInfo As ProcessStartInfo, eVariables As Dictionary(Of String, String))
        For Each ev In eVariables
            pInfo.EnvironmentVariables.Add(ev.Key, ev.Value)
        Next
    End Sub
    Sub SetRedirectionSource(writer As StringWriter)
        tWriter = writer
    End Sub
    ''' <summary>
    ''' Redirection needs UseShellExecute off, so these settings are forced whatever the caller
    ''' passed. Any exception from starting, piping or waiting is written to the console, shown in a
    ''' message box and returned as -1.
    ''' </summary>
    Private Async Function StartApplication(pInfo As ProcessStartInfo) As Task(Of Integer)
        pInfo.RedirectStandardOutput = True
        pInfo.RedirectStandardError = True

        pInfo.UseShellExecute = False
        pInfo.CreateNoWindow = True

        Dim tProcess As New Process()
        tProcess.StartInfo = pInfo

        Try
            tProcess.Start()
            ' Both pipes share one writer, so output and error text interleave chunk by chunk in
            ' the order they arrive.
            Dim outputPipe As New StreamPipe(tProcess.StandardOutput, tWriter)
            Dim errorPipe As New StreamPipe(tProcess.StandardError, tWriter)
            outputPipe.Connect()
            errorPipe.Connect()

            tProcess.EnableRaisingEvents = True

            Return Await Task.Run(Function()
                                      tProcess.WaitForExit()

                                      ' Disconnecting only after exit lets each pipe drain what
                                      ' the finished process left, before Finally disposes the
                                      ' process.
                                      outputPipe.Disconnect()
                                      errorPipe.Disconnect()

                                      Return tProcess.ExitCode
                                  End Function)
        Catch ex As Exception
            Dim message = $"Failed to start process due to {ex.Message}"
            Console.WriteLine(message)
            MsgBox(message)
            Return -1
        Finally
            tProcess.Dispose()
        End Try
    End Function

    Async Function StartApplicationAsync(applicationFile As String, Optional args As String = "") As Task(Of Integer)

        Dim tArgs As New ProcessStartInfo()
        tArgs.FileName = applicationFile
        tArgs.Arguments = args
        Return Await StartApplication(tArgs)
    End Function
    Async Function RunScriptApplicationAsync(applicationFile As String, environmentVariables As Dictionary(Of String, String), Optional args As String = "") As Task(Of Integer)
        Dim tProcessArgs As New ProcessStartInfo()

        ' For example, current directory C:\app and file run.bat give C:\app\Scripts\run.bat, and
        ' the script runs from C:\app\Scripts.
        Dim filePath = Path.GetFullPath($"{Directory.GetCurrentDirectory()}/Scripts/{applicationFile}")
        tProcessArgs.FileName = filePath
        tProcessArgs.WorkingDirectory = Path.GetFullPath($"{Directory.GetCurrentDirectory()}/Scripts")

        For Each ev In environmentVariables
            ' The dictionary already holds the inherited environment, so a name already set there,
            ' such as PATH, makes Add throw outside StartApplication's Try.
            tProcessArgs.EnvironmentVariables.Add(ev.Key, ev.Value)
        Next

        tProcessArgs.Arguments = args

        Return Await StartApplication(tProcessArgs)
    End Function

End Module
