' Copies text from a reader to a writer on a background task until told to stop. Connect starts
' the copy loop and Disconnect cancels it, waits briefly and clears the token and task, so the
' pipe can be connected again afterwards.
Imports System.IO
Imports System.Threading

Public Class StreamPipe
    ''' <summary>
    ''' 4096 characters per read.
    ''' </summary>
    Private Const BufferSize As Integer = &H1000

    Public Sub New(_source As TextReader, _dest As TextWriter)
        Source = _source
        Destination = _dest
    End Sub

    Public ReadOnly Source As TextReader
    Public ReadOnly Destination As TextWriter

    Private cancellationToken As CancellationTokenSource
    Private worker As Task

    Public Sub Connect()
        cancellationToken = New CancellationTokenSource()
        ' The worker keeps its own token, since Disconnect drops the source while a read may still block.
        Dim token = cancellationToken.Token

        worker = Task.Run(Sub()
                              Dim buffer As Char() = New Char(BufferSize - 1) {}
                              Dim length As Integer

                              While Not token.IsCancellationRequested
                                  Thread.Sleep(0)
                                  ' Read blocks until data arrives or the stream ends. At the end
                                  ' it returns 0, so the loop keeps polling, yielding through
                                  ' Sleep(0), until cancellation.
                                  length = Source.Read(buffer, 0, BufferSize)

                                  If length > 0 Then
                                      Destination.Write(buffer, 0, length)
                                  End If
                              End While

                              ' Reading on to the end after cancellation picks up output written
                              ' just before the stop.
                              length = Source.Read(buffer, 0, BufferSize)

                              While length > 0
                                  Destination.Write(buffer, 0, length)
                                  length = Source.Read(buffer, 0, BufferSize)
                              End While
                          End Sub)
    End Sub

    Public Sub Disconnect()
        If cancellationToken IsNot Nothing Then
            cancellationToken.Cancel()
        End If

        If worker IsNot Nothing Then
            ' Waits at most one second. If the worker is still blocked in a read, Disconnect
            ' returns without it.
            worker.Wait(1000)
            worker = Nothing
        End If

        cancellationToken = Nothing
    End Sub
End Class
