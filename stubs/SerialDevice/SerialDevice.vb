' Stand-in for one of the company's serial devices, or a command valve (a device is not rebuilt). It
' talks over its standard input and output, which socat joins to a pseudo-terminal linked as a serial
' port of this machine:
'   socat PTY,link=/dev/ttyUSB0,raw,echo=0 "SYSTEM:\"mono SerialDevice.exe 'IDN' 'VERSION' ['POWEROFFFILE']\""
' It answers each line, ended by a carriage return or a line feed: "*IDN?" with IDN, "version" with
' VERSION, "setsn N" with a prompt line, then "sn" with N. As a command valve, "c-sn X" and
' "config-pn Y" store X and Y, and "sn" and "pn" answer them. While the file POWEROFFFILE exists, the
' device is powered off and answers nothing.
Module SerialDevice
    Sub Main(args As String())
        Dim answers As New Dictionary(Of String, String) From {{"*IDN?", args(0)}, {"version", args(1)}}
        Dim line As String = ""
        Do
            Dim received = Console.In.Read()
            If received < 0 Then Return
            If received <> 10 AndAlso received <> 13 Then
                line &= ChrW(received)
                Continue Do
            End If

            Dim command = line.Split({" "c}, 2)
            Dim question = line
            line = ""
            If args.Length > 2 AndAlso IO.File.Exists(args(2)) Then Continue Do

            Select Case command(0)
                Case "setsn"
                    answers("sn") = command(1)
                    Console.Out.Write(">" & vbLf)
                Case "c-sn"
                    answers("sn") = command(1)
                Case "config-pn"
                    answers("pn") = command(1)
                Case Else
                    If answers.ContainsKey(question) Then Console.Out.Write(answers(question) & vbLf)
            End Select
            Console.Out.Flush()
        Loop
    End Sub
End Module
