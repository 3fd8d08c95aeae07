<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommandValveForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CommandValveForm))
        Me.Upload_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LotNumber_TextBox = New System.Windows.Forms.TextBox()
        Me.PNumber_TextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Configure_Button = New System.Windows.Forms.Button()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ConfiguredSN_Label = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ConfiguredPN_Label = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ValvePort_Label = New System.Windows.Forms.Label()
        Me.ValveType_ComboBox = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Verify_Button = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.PN_TextBox = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SN_TextBox = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Firmware_TextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Upload_Firmware_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Upload_Button
        '
        Me.Upload_Button.BackColor = System.Drawing.Color.MistyRose
        Me.Upload_Button.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Upload_Button.Location = New System.Drawing.Point(21, 105)
        Me.Upload_Button.Name = "Upload_Button"
        Me.Upload_Button.Size = New System.Drawing.Size(194, 37)
        Me.Upload_Button.TabIndex = 0
        Me.Upload_Button.Text = "BOOTLOADER + FIRMWARE"
        Me.Upload_Button.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(417, 22)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "(1) Upload Program (Before Assembled)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(203, 56)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "- Connect programmer to PCB." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Connect USB cable to PCB." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Co" &
    "nnect power to PCB." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'LotNumber_TextBox
        '
        Me.LotNumber_TextBox.Location = New System.Drawing.Point(121, 326)
        Me.LotNumber_TextBox.Name = "LotNumber_TextBox"
        Me.LotNumber_TextBox.Size = New System.Drawing.Size(160, 20)
        Me.LotNumber_TextBox.TabIndex = 4
        '
        'PNumber_TextBox
        '
        Me.PNumber_TextBox.Location = New System.Drawing.Point(121, 379)
        Me.PNumber_TextBox.Name = "PNumber_TextBox"
        Me.PNumber_TextBox.Size = New System.Drawing.Size(160, 20)
        Me.PNumber_TextBox.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(30, 329)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 14)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Lot Number"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(30, 382)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 14)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "P Number"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 223)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(259, 70)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "- Connect USB cable to PCB." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Enter lot/job number." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Sele" &
    "ct valve type to set P-Number." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Click ""CONFIGURE""." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Power cycle the" &
    " valve." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(13, 196)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(351, 22)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "(2) Configure (After Assembled)"
        '
        'Configure_Button
        '
        Me.Configure_Button.BackColor = System.Drawing.Color.PeachPuff
        Me.Configure_Button.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Configure_Button.Location = New System.Drawing.Point(121, 418)
        Me.Configure_Button.Name = "Configure_Button"
        Me.Configure_Button.Size = New System.Drawing.Size(111, 37)
        Me.Configure_Button.TabIndex = 11
        Me.Configure_Button.Text = "CONFIGURE"
        Me.Configure_Button.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 375)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 14)
        Me.Label3.TabIndex = 12
        '
        'ConfiguredSN_Label
        '
        Me.ConfiguredSN_Label.AutoSize = True
        Me.ConfiguredSN_Label.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfiguredSN_Label.Location = New System.Drawing.Point(9, 458)
        Me.ConfiguredSN_Label.Name = "ConfiguredSN_Label"
        Me.ConfiguredSN_Label.Size = New System.Drawing.Size(105, 14)
        Me.ConfiguredSN_Label.TabIndex = 13
        Me.ConfiguredSN_Label.Text = "Not Configured"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(144, 273)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(0, 14)
        Me.Label9.TabIndex = 14
        '
        'ConfiguredPN_Label
        '
        Me.ConfiguredPN_Label.AutoSize = True
        Me.ConfiguredPN_Label.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfiguredPN_Label.Location = New System.Drawing.Point(9, 487)
        Me.ConfiguredPN_Label.Name = "ConfiguredPN_Label"
        Me.ConfiguredPN_Label.Size = New System.Drawing.Size(105, 14)
        Me.ConfiguredPN_Label.TabIndex = 16
        Me.ConfiguredPN_Label.Text = "Not Configured"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 304)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(105, 14)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Command Valve:"
        '
        'ValvePort_Label
        '
        Me.ValvePort_Label.AutoSize = True
        Me.ValvePort_Label.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValvePort_Label.Location = New System.Drawing.Point(118, 304)
        Me.ValvePort_Label.Name = "ValvePort_Label"
        Me.ValvePort_Label.Size = New System.Drawing.Size(98, 14)
        Me.ValvePort_Label.TabIndex = 18
        Me.ValvePort_Label.Text = "Not Connected"
        '
        'ValveType_ComboBox
        '
        Me.ValveType_ComboBox.DisplayMember = "P-Number"
        Me.ValveType_ComboBox.FormattingEnabled = True
        Me.ValveType_ComboBox.Items.AddRange(New Object() {"KF-16 Viton", "KF-25 Viton", "KF-40 Viton", "KF-50 Viton", "CF 1.33 Viton", "CF 2.125 Viton", "CF 2.75 Viton", "CF 3.375 Viton", "KF-16 Kalrez", "KF-25 Kalrez", "KF-40 Kalrez", "KF-50 Kalrez", "CF 1.33 Kalrez", "CF 2.125 Kalrez", "CF 2.75 Kalrez", "CF 3.375 Kalrez"})
        Me.ValveType_ComboBox.Location = New System.Drawing.Point(121, 352)
        Me.ValveType_ComboBox.Name = "ValveType_ComboBox"
        Me.ValveType_ComboBox.Size = New System.Drawing.Size(160, 21)
        Me.ValveType_ComboBox.TabIndex = 21
        Me.ValveType_ComboBox.ValueMember = "P-Number"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(30, 355)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(77, 14)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "Valve Type"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(13, 529)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(120, 22)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "(3) Verify"
        '
        'Verify_Button
        '
        Me.Verify_Button.BackColor = System.Drawing.Color.PaleGreen
        Me.Verify_Button.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Verify_Button.Location = New System.Drawing.Point(126, 565)
        Me.Verify_Button.Name = "Verify_Button"
        Me.Verify_Button.Size = New System.Drawing.Size(111, 37)
        Me.Verify_Button.TabIndex = 24
        Me.Verify_Button.Text = "VERIFY"
        Me.Verify_Button.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(49, 637)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(63, 14)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "P Number"
        '
        'PN_TextBox
        '
        Me.PN_TextBox.Location = New System.Drawing.Point(126, 634)
        Me.PN_TextBox.Name = "PN_TextBox"
        Me.PN_TextBox.ReadOnly = True
        Me.PN_TextBox.Size = New System.Drawing.Size(169, 20)
        Me.PN_TextBox.TabIndex = 25
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(35, 611)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(77, 14)
        Me.Label17.TabIndex = 28
        Me.Label17.Text = "Lot Number"
        '
        'SN_TextBox
        '
        Me.SN_TextBox.Location = New System.Drawing.Point(126, 608)
        Me.SN_TextBox.Name = "SN_TextBox"
        Me.SN_TextBox.ReadOnly = True
        Me.SN_TextBox.Size = New System.Drawing.Size(169, 20)
        Me.SN_TextBox.TabIndex = 27
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(49, 663)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 14)
        Me.Label18.TabIndex = 30
        Me.Label18.Text = "Firmware"
        '
        'Firmware_TextBox
        '
        Me.Firmware_TextBox.Location = New System.Drawing.Point(126, 660)
        Me.Firmware_TextBox.Name = "Firmware_TextBox"
        Me.Firmware_TextBox.ReadOnly = True
        Me.Firmware_TextBox.Size = New System.Drawing.Size(169, 20)
        Me.Firmware_TextBox.TabIndex = 29
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(14, 155)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(147, 14)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "- Cycle valve power." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Upload_Firmware_Button
        '
        Me.Upload_Firmware_Button.BackColor = System.Drawing.Color.MistyRose
        Me.Upload_Firmware_Button.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Upload_Firmware_Button.Location = New System.Drawing.Point(236, 105)
        Me.Upload_Firmware_Button.Name = "Upload_Firmware_Button"
        Me.Upload_Firmware_Button.Size = New System.Drawing.Size(194, 37)
        Me.Upload_Firmware_Button.TabIndex = 32
        Me.Upload_Firmware_Button.Text = "FIRMWARE ONLY"
        Me.Upload_Firmware_Button.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(477, 701)
        Me.Controls.Add(Me.Upload_Firmware_Button)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Firmware_TextBox)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.SN_TextBox)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.PN_TextBox)
        Me.Controls.Add(Me.Verify_Button)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ValveType_ComboBox)
        Me.Controls.Add(Me.ValvePort_Label)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ConfiguredPN_Label)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ConfiguredSN_Label)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Configure_Button)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PNumber_TextBox)
        Me.Controls.Add(Me.LotNumber_TextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Upload_Button)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "CommandValve Programmer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Upload_Button As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents LotNumber_TextBox As TextBox
    Friend WithEvents PNumber_TextBox As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Configure_Button As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents ConfiguredSN_Label As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents ConfiguredPN_Label As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents ValvePort_Label As Label
    Public WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents ValveType_ComboBox As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Verify_Button As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents PN_TextBox As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents SN_TextBox As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Firmware_TextBox As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Upload_Firmware_Button As Button
End Class
