Imports System.Threading
Imports Xunit

''' <summary>
''' The command valve wizard, made directly (its creator needs a WPF parent window), with the stand-in
''' valve on a serial port of this machine. It needs a display: run under Xvfb.
''' </summary>
Public Class CommandValveFormTests
    <Fact>
    Public Sub ValveTypeSetsThePNumberOfVitonTypesOnly()
        Using form As New CommandValveForm
            For Each valveType As String In form.ValveType_ComboBox.Items
                form.ValveType_ComboBox.SelectedItem = valveType
                If valveType.EndsWith("Viton") Then
                    Assert.Matches("^\d+$", form.PNumber_TextBox.Text)
                Else
                    Assert.Equal("", form.PNumber_TextBox.Text)
                End If
            Next
            form.ValveType_ComboBox.SelectedItem = "KF-40 Viton"
            Assert.Equal("388", form.PNumber_TextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureWritesLotAndPNumberThroughAPowerCycleThenVerifies()
        Using valve As New StandInDevice("/dev/ttyUSB0", "CYNOLOR VALVE", "3.1.4"),
              form As New CommandValveForm
            form.Show()
            form.LotNumber_TextBox.Text = "L20261216"
            form.ValveType_ComboBox.SelectedItem = "KF-25 Viton"
            ' Does what the operator does on the form's prompts, a moment after each: takes the
            ' valve's power away, then gives it back.
            Dim powerCycle = Task.Run(Sub()
                                        SpinWait.SpinUntil(Function() form.Configure_Button.Text = "Disconnect Valve Power.")
                                        Thread.Sleep(500)
                                        valve.PowerOff()
                                        SpinWait.SpinUntil(Function() form.Configure_Button.Text = "Connect Valve Power.")
                                        valve.PowerOn()
                                    End Sub)

            form.ConfigureCommandValve()

            Assert.True(powerCycle.IsCompleted)
            Assert.Equal({"L20261216", "389"}, {form.ConfiguredSN_Label.Text, form.ConfiguredPN_Label.Text})
            Assert.Equal({"L20261216", "389", "3.1.4"}, {form.SN_TextBox.Text, form.PN_TextBox.Text, form.Firmware_TextBox.Text})
            Assert.Equal("Connected on /dev/ttyUSB0", form.ValvePort_Label.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureGivesUpOnAValveThatIsNotRepowered()
        Using valve As New StandInDevice("/dev/ttyUSB0", "CYNOLOR VALVE", "3.1.4"),
              form As New CommandValveForm
            form.Show()
            ' The operator takes the valve's power away and never gives it back, then closes the
            ' message that the form shows. A form still waiting after 90 seconds gets the power back.
            Dim messageShown As Boolean
            Dim powerOff = Task.Run(Sub()
                                      SpinWait.SpinUntil(Function() form.Configure_Button.Text = "Disconnect Valve Power.")
                                      valve.PowerOff()
                                      messageShown = SpinWait.SpinUntil(Function() System.Windows.Forms.Application.OpenForms.Count > 1, 90000)
                                      If messageShown Then
                                          form.Invoke(Sub() System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).First(Function(f) f IsNot form).Close())
                                      Else
                                          valve.PowerOn()
                                      End If
                                  End Sub)

            form.ConfigureCommandValve()

            powerOff.Wait()
            Assert.True(messageShown)
            Assert.Equal("CONFIGURE", form.Configure_Button.Text)
        End Using
    End Sub
End Class
