Imports System.IO
Imports System.Windows.Controls

''' <summary>
''' The writer that the program's console output and its scripts' output go to: it shows what is
''' written in a RichTextBox. Writes come from worker threads too, so the text is appended on the
''' box's dispatcher, in the order it was written.
''' </summary>
Public Class ConsoleWrapper
    Inherits StringWriter

    Private ReadOnly box As RichTextBox

    Public Sub New(output As RichTextBox)
        box = output
    End Sub

    Public Overrides Sub Write(value As Char)
        Append(value)
    End Sub

    Public Overrides Sub Write(value As String)
        Append(value)
    End Sub

    Public Overrides Sub Write(buffer As Char(), index As Integer, count As Integer)
        Append(New String(buffer, index, count))
    End Sub

    Private Sub Append(text As String)
        box.Dispatcher.BeginInvoke(New Action(Sub()
                                                  box.AppendText(text)
                                                  box.ScrollToEnd()
                                              End Sub))
    End Sub
End Class
