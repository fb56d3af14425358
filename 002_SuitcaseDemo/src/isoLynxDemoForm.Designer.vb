<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class isoLynxDemoForm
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
        Me.ButtonConnect = New System.Windows.Forms.Button
        Me.ListBoxSerialPorts = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxTemperature = New System.Windows.Forms.TextBox
        Me.TextBoxPotInput = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ButtonDChan1Change = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBoxDChan0 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ButtonDChan1Blink = New System.Windows.Forms.Button
        Me.HScrollBarVOut = New System.Windows.Forms.HScrollBar
        Me.TextBoxVOut = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.RadioButtonEthernet = New System.Windows.Forms.RadioButton
        Me.RadioButtonSerial = New System.Windows.Forms.RadioButton
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxSerialSpeedHelp = New System.Windows.Forms.TextBox
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.TextBoxFWRevSystem = New System.Windows.Forms.TextBox
        Me.TextBoxFWRevEthernet = New System.Windows.Forms.TextBox
        Me.TextBoxFWRevDigital = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Location = New System.Drawing.Point(231, 18)
        Me.ButtonConnect.Name = "ButtonConnect"
        Me.ButtonConnect.Size = New System.Drawing.Size(75, 23)
        Me.ButtonConnect.TabIndex = 0
        Me.ButtonConnect.Text = "Connect"
        Me.ButtonConnect.UseVisualStyleBackColor = True
        '
        'ListBoxSerialPorts
        '
        Me.ListBoxSerialPorts.FormattingEnabled = True
        Me.ListBoxSerialPorts.Location = New System.Drawing.Point(73, 41)
        Me.ListBoxSerialPorts.Name = "ListBoxSerialPorts"
        Me.ListBoxSerialPorts.Size = New System.Drawing.Size(53, 56)
        Me.ListBoxSerialPorts.Sorted = True
        Me.ListBoxSerialPorts.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(47, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Temperature:"
        '
        'TextBoxTemperature
        '
        Me.TextBoxTemperature.Location = New System.Drawing.Point(123, 64)
        Me.TextBoxTemperature.Name = "TextBoxTemperature"
        Me.TextBoxTemperature.Size = New System.Drawing.Size(46, 20)
        Me.TextBoxTemperature.TabIndex = 5
        '
        'TextBoxPotInput
        '
        Me.TextBoxPotInput.Location = New System.Drawing.Point(123, 90)
        Me.TextBoxPotInput.Name = "TextBoxPotInput"
        Me.TextBoxPotInput.Size = New System.Drawing.Size(46, 20)
        Me.TextBoxPotInput.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Potentiometer Input:"
        '
        'ButtonDChan1Change
        '
        Me.ButtonDChan1Change.Location = New System.Drawing.Point(126, 45)
        Me.ButtonDChan1Change.Name = "ButtonDChan1Change"
        Me.ButtonDChan1Change.Size = New System.Drawing.Size(70, 23)
        Me.ButtonDChan1Change.TabIndex = 8
        Me.ButtonDChan1Change.Text = "Turn On"
        Me.ButtonDChan1Change.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(59, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Channel 0:"
        '
        'TextBoxDChan0
        '
        Me.TextBoxDChan0.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TextBoxDChan0.Location = New System.Drawing.Point(126, 19)
        Me.TextBoxDChan0.Name = "TextBoxDChan0"
        Me.TextBoxDChan0.Size = New System.Drawing.Size(26, 20)
        Me.TextBoxDChan0.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(59, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Channel 1:"
        '
        'ButtonDChan1Blink
        '
        Me.ButtonDChan1Blink.Location = New System.Drawing.Point(202, 45)
        Me.ButtonDChan1Blink.Name = "ButtonDChan1Blink"
        Me.ButtonDChan1Blink.Size = New System.Drawing.Size(70, 23)
        Me.ButtonDChan1Blink.TabIndex = 13
        Me.ButtonDChan1Blink.Text = "Blink"
        Me.ButtonDChan1Blink.UseVisualStyleBackColor = True
        '
        'HScrollBarVOut
        '
        Me.HScrollBarVOut.Location = New System.Drawing.Point(150, 16)
        Me.HScrollBarVOut.Name = "HScrollBarVOut"
        Me.HScrollBarVOut.Size = New System.Drawing.Size(135, 19)
        Me.HScrollBarVOut.TabIndex = 14
        '
        'TextBoxVOut
        '
        Me.TextBoxVOut.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TextBoxVOut.Location = New System.Drawing.Point(180, 38)
        Me.TextBoxVOut.Name = "TextBoxVOut"
        Me.TextBoxVOut.Size = New System.Drawing.Size(44, 20)
        Me.TextBoxVOut.TabIndex = 15
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(53, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Voltage out:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(118, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "-10V"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(288, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(26, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "10V"
        '
        'RadioButtonEthernet
        '
        Me.RadioButtonEthernet.AutoSize = True
        Me.RadioButtonEthernet.Location = New System.Drawing.Point(16, 18)
        Me.RadioButtonEthernet.Name = "RadioButtonEthernet"
        Me.RadioButtonEthernet.Size = New System.Drawing.Size(180, 17)
        Me.RadioButtonEthernet.TabIndex = 19
        Me.RadioButtonEthernet.TabStop = True
        Me.RadioButtonEthernet.Text = "Ethernet (fixed to 192.168.0.215)"
        Me.RadioButtonEthernet.UseVisualStyleBackColor = True
        '
        'RadioButtonSerial
        '
        Me.RadioButtonSerial.AutoSize = True
        Me.RadioButtonSerial.Location = New System.Drawing.Point(16, 41)
        Me.RadioButtonSerial.Name = "RadioButtonSerial"
        Me.RadioButtonSerial.Size = New System.Drawing.Size(51, 17)
        Me.RadioButtonSerial.TabIndex = 20
        Me.RadioButtonSerial.TabStop = True
        Me.RadioButtonSerial.Text = "Serial"
        Me.RadioButtonSerial.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(230, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 13)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "V"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(177, 93)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(32, 13)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "ohms"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(175, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "degrees C"
        '
        'TextBoxSerialSpeedHelp
        '
        Me.TextBoxSerialSpeedHelp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxSerialSpeedHelp.Location = New System.Drawing.Point(132, 47)
        Me.TextBoxSerialSpeedHelp.Multiline = True
        Me.TextBoxSerialSpeedHelp.Name = "TextBoxSerialSpeedHelp"
        Me.TextBoxSerialSpeedHelp.ReadOnly = True
        Me.TextBoxSerialSpeedHelp.Size = New System.Drawing.Size(174, 50)
        Me.TextBoxSerialSpeedHelp.TabIndex = 22
        Me.TextBoxSerialSpeedHelp.TabStop = False
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(135, 423)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 27
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'TextBoxFWRevSystem
        '
        Me.TextBoxFWRevSystem.Location = New System.Drawing.Point(123, 14)
        Me.TextBoxFWRevSystem.Name = "TextBoxFWRevSystem"
        Me.TextBoxFWRevSystem.ReadOnly = True
        Me.TextBoxFWRevSystem.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxFWRevSystem.TabIndex = 28
        Me.TextBoxFWRevSystem.TabStop = False
        '
        'TextBoxFWRevEthernet
        '
        Me.TextBoxFWRevEthernet.Location = New System.Drawing.Point(123, 38)
        Me.TextBoxFWRevEthernet.Name = "TextBoxFWRevEthernet"
        Me.TextBoxFWRevEthernet.ReadOnly = True
        Me.TextBoxFWRevEthernet.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxFWRevEthernet.TabIndex = 29
        Me.TextBoxFWRevEthernet.TabStop = False
        '
        'TextBoxFWRevDigital
        '
        Me.TextBoxFWRevDigital.Location = New System.Drawing.Point(123, 62)
        Me.TextBoxFWRevDigital.Name = "TextBoxFWRevDigital"
        Me.TextBoxFWRevDigital.ReadOnly = True
        Me.TextBoxFWRevDigital.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxFWRevDigital.TabIndex = 30
        Me.TextBoxFWRevDigital.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(42, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(75, 13)
        Me.Label14.TabIndex = 31
        Me.Label14.Text = "System Board:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(36, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(81, 13)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "Ethernet Board:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(48, 65)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(69, 13)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Digital Panel:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBoxTemperature)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.TextBoxPotInput)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.HScrollBarVOut)
        Me.GroupBox1.Controls.Add(Me.TextBoxVOut)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 121)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(321, 119)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Analog Channels"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonDChan1Blink)
        Me.GroupBox2.Controls.Add(Me.ButtonDChan1Change)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TextBoxDChan0)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 246)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(321, 76)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Digital Panel 0"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ListBoxSerialPorts)
        Me.GroupBox3.Controls.Add(Me.TextBoxSerialSpeedHelp)
        Me.GroupBox3.Controls.Add(Me.ButtonConnect)
        Me.GroupBox3.Controls.Add(Me.RadioButtonEthernet)
        Me.GroupBox3.Controls.Add(Me.RadioButtonSerial)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(321, 103)
        Me.GroupBox3.TabIndex = 36
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Connection Method"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextBoxFWRevDigital)
        Me.GroupBox4.Controls.Add(Me.TextBoxFWRevSystem)
        Me.GroupBox4.Controls.Add(Me.TextBoxFWRevEthernet)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 328)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(321, 89)
        Me.GroupBox4.TabIndex = 37
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Firmware Revision"
        '
        'isoLynxDemoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 454)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonClose)
        Me.Name = "isoLynxDemoForm"
        Me.Text = "isoLynx Suitcase Demo 1.2"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonConnect As System.Windows.Forms.Button
    Friend WithEvents ListBoxSerialPorts As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTemperature As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPotInput As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonDChan1Change As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDChan0 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ButtonDChan1Blink As System.Windows.Forms.Button
    Friend WithEvents HScrollBarVOut As System.Windows.Forms.HScrollBar
    Friend WithEvents TextBoxVOut As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonEthernet As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSerial As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents TextBoxSerialSpeedHelp As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFWRevSystem As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFWRevEthernet As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFWRevDigital As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox

End Class
