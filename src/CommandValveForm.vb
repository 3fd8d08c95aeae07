' Drives a command valve over a serial port from a Windows form. It finds the valve by sending
' "*IDN?" to each port, writes a serial and part number to it, and reads them back. ConnectToValve
' leaves SerialPort1 open on the port that answered and records that port in CommandValvePort, so
' the configure and verify steps write to it at once and then close it themselves.
' TestValveConnection reopens the recorded port to set ValveConnected, which the configure step
' polls to follow the valve going off power and back on. Two buttons run batch files for flashing
' and firmware upload.
Imports System.IO.Ports

Public Class CommandValveForm
    Implements IWizard

    Private Sub Upload_Button_Click(sender As Object, e As EventArgs) Handles Upload_Button.Click
        ' Runs the batch file from the current working directory and blocks the UI thread until it
        ' exits.
        Using p As New Process
            p.EnableRaisingEvents = True
            p.StartInfo.FileName = "cmdvalveflashprog.bat"
            p.Start()
            p.WaitForExit()
        End Using
    End Sub

    Private Sub Upload_Firmware_Button_Click(sender As Object, e As EventArgs) Handles Upload_Firmware_Button.Click
        ' Same as the flash button, but with the firmware upload batch file.
        Using p As New Process
            p.EnableRaisingEvents = True
            p.StartInfo.FileName = "cmdvalveuploadfirmware.bat"
            p.Start()
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Configuring needs a power cycle, so this blocks the UI until the valve has dropped off the
    ''' port and come back, or has not come back within 30 seconds.
    ''' </summary>
    Private Sub Configure_Button_Click(sender As Object, e As EventArgs) Handles Configure_Button.Click
        ConfigureCommandValve()
    End Sub

    ''' <summary>
    ''' Returns True on the first port that answers with a non-empty line and leaves SerialPort1
    ''' open there, so callers must send their commands and close it. Returns False once every port
    ''' has failed.
    ''' </summary>
    Public Function ConnectToValve()
        myPorts = SerialPort.GetPortNames()

        ' look through all the serial ports until we find a working one.
        For Each myPort In myPorts
            Try
                SerialPort1.PortName = myPort
                SerialPort1.Open()
                SerialPort1.ReadTimeout = 300
                SerialPort1.Write("*IDN?" & vbCr)

                ' In VB, comparing a String to Nothing with = also matches an empty string, so an
                ' empty reply counts as no valve. No reply at all raises a TimeoutException after
                ' 300 ms, which lands in the Catch.
                If (SerialPort1.ReadLine() = Nothing) Then
                    SerialPort1.Close()
                    ValveConnected = False
                Else
                    CommandValvePort = myPort
                    ValvePort_Label.Text = "Connected on " & CommandValvePort
                    ValveConnected = True
                    Return True
                End If
            Catch ex As Exception
                ' A port that cannot be opened or times out is closed and skipped, and
                ' ValveConnected is left as it was.
                SerialPort1.Close()
            End Try
        Next

        Return False
    End Function

    Public Sub ConfigureCommandValve()
        If (Not ConnectToValve()) Then
            MsgBox("No valve found.")
            Exit Sub
        End If
        'we have a valve

        Dim manufDate = "c-sn " & LotNumber_TextBox.Text & vbCr
        Dim projID = "config-pn " & PNumber_TextBox.Text & vbCr

        ' Both settings go out on the port ConnectToValve left open, each ended by a carriage
        ' return. For example, lot "A12" and part "389" send "c-sn A12" and then "config-pn 389".
        SerialPort1.Write(manufDate)
        SerialPort1.Write(projID)

        ' Closed before polling, because TestValveConnection opens the port itself on every call.
        SerialPort1.Close()

        Configure_Button.Text = "Disconnect Valve Power."
        Configure_Button.BackColor = Color.Tomato
        Refresh()

        ' Polls with no time limit until the valve stops answering, which signals that its power
        ' was removed.
        While (ValveConnected)
            TestValveConnection()
        End While

        Configure_Button.Text = "Connect Valve Power."
        Configure_Button.BackColor = Color.PaleGreen
        Refresh()

        ' Waits for the valve to answer again on the same port name, for 30 seconds at most: a valve
        ' that is not repowered, or comes back on another port, ends the configuration.
        Dim deadline = Date.Now.AddSeconds(30)
        While (ValveConnected = False AndAlso Date.Now < deadline)
            TestValveConnection()
        End While

        If (Not ValveConnected) Then
            Configure_Button.BackColor = Color.PeachPuff
            Configure_Button.Text = "CONFIGURE"
            MsgBox("The valve did not answer after its power was connected. Please configure it again.")
            Exit Sub
        End If

        ' Reopened by the port name recorded during the scan. ReadTimeout still holds the 1000 ms
        ' set by the last poll.
        SerialPort1.PortName = CommandValvePort
        SerialPort1.Open()

        Try
            SerialPort1.Write("sn" & vbCr)
            ConfiguredSN_Label.Text = SerialPort1.ReadLine()

            SerialPort1.Write("pn" & vbCr)
            ConfiguredPN_Label.Text = SerialPort1.ReadLine()
        Catch ex As TimeoutException
            ' Exit Sub here still runs the Finally, so the port is closed and the button reset
            ' before the method returns.
            MsgBox("The valve did not answer. Please configure it again.")
            Exit Sub
        Finally
            SerialPort1.Close()
            Configure_Button.BackColor = Color.PeachPuff
            Configure_Button.Text = "CONFIGURE"
        End Try

        ' Runs a full verification, which rescans the ports and fills the serial, part and
        ' firmware boxes from fresh reads.
        Verify_Button_Click(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Sets ValveConnected to whether the valve on CommandValvePort answers within 1000 ms. Any
    ''' error, such as the port vanishing while the valve is unpowered, counts as not connected, and
    ''' the port is closed on every path.
    ''' </summary>
    Public Sub TestValveConnection()
        SerialPort1.PortName = CommandValvePort

        Try
            SerialPort1.Open()
            SerialPort1.ReadTimeout = 1000
            SerialPort1.Write("*IDN?" & vbCr)

            If (SerialPort1.ReadLine() = Nothing) Then
                SerialPort1.Close()
                ValveConnected = False
            Else
                ValveConnected = True
                SerialPort1.Close()
            End If
        Catch ex As Exception
            ValveConnected = False
            SerialPort1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Steps the valve through open, close, 45 degrees and homing, pausing on a message box after
    ''' each command so the operator can check the motion by eye.
    ''' </summary>
    Private Sub Test_Button_Click(sender As Object, e As EventArgs)

        SerialPort1.PortName = CommandValvePort
        SerialPort1.Open()

        SerialPort1.Write("open" & vbCr)
        MsgBox("Is the Valve Open?")
        SerialPort1.Write("close" & vbCr)
        MsgBox("Is the Valve Closed?")

        SerialPort1.Write("ang 45" & vbCr)
        MsgBox("Is the Valve Around 45 Degrees?")


        SerialPort1.Write("home" & vbCr)
        MsgBox("Did the Valve Run the Homing Cycle?")

        MsgBox("Testing Complete!")

        SerialPort1.Close()

    End Sub

    Private Sub ValveType_ComboBox_SelectedValueChanged(sender As Object, e As EventArgs) Handles ValveType_ComboBox.SelectedValueChanged
        Dim pnum As String
        ' Maps the chosen valve type to the part number that ConfigureCommandValve sends. For
        ' example, "KF-25 Viton" yields "389", while any other item, or no selection, clears the
        ' box.
        If (ValveType_ComboBox.SelectedItem = "KF-16 Viton") Then
            pnum = "390"
        ElseIf (ValveType_ComboBox.SelectedItem = "KF-25 Viton") Then
            pnum = "389"
        ElseIf (ValveType_ComboBox.SelectedItem = "KF-40 Viton") Then
            pnum = "388"
        ElseIf (ValveType_ComboBox.SelectedItem = "KF-50 Viton") Then
            pnum = "185"
        ElseIf (ValveType_ComboBox.SelectedItem = "CF 1.33 Viton") Then
            pnum = "517"
        ElseIf (ValveType_ComboBox.SelectedItem = "CF 2.125 Viton") Then
            pnum = "436"
        ElseIf (ValveType_ComboBox.SelectedItem = "CF 2.75 Viton") Then
            pnum = "437"
        ElseIf (ValveType_ComboBox.SelectedItem = "CF 3.375 Viton") Then
            pnum = "438"
        Else
            pnum = ""
        End If

        PNumber_TextBox.Text = pnum

    End Sub

    ''' <summary>
    ''' Clears the three boxes first, so values from an earlier valve never stay on screen when the
    ''' scan or a read fails.
    ''' </summary>
    Private Sub Verify_Button_Click(sender As Object, e As EventArgs) Handles Verify_Button.Click
        SN_TextBox.Text = ""
        PN_TextBox.Text = ""
        Firmware_TextBox.Text = ""
        Dim isConnected As Boolean
        isConnected = ConnectToValve()

        If (isConnected) Then
            Try
                SerialPort1.Write("sn" & vbCr)
                SN_TextBox.Text = SerialPort1.ReadLine()

                SerialPort1.Write("pn" & vbCr)
                PN_TextBox.Text = SerialPort1.ReadLine()

                SerialPort1.Write("version" & vbCr)
                Firmware_TextBox.Text = SerialPort1.ReadLine()
            Catch ex As TimeoutException
                ' A timeout leaves the boxes read so far filled and the rest empty.
                MsgBox("The valve did not answer.")
            Finally
                SerialPort1.Close()
            End Try
        Else
            MsgBox("No valve connected.")
        End If
    End Sub

    Public Sub InitializeWizard(wizardArgs As Object) Implements IWizard.InitializeWizard

    End Sub


End Class
