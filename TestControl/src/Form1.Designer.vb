Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdSerial As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Waci As Jalvivex.WACI
    Friend WithEvents cmdEvent As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdIR As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdRelay As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdLog As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdFirmware As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdGetVar As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdSetVar As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdDIO As System.Windows.Forms.Button
    Friend WithEvents txtVal As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Waci = New Jalvivex.WACI()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmdSerial = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdEvent = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdIR = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdRelay = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdLog = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdFirmware = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdGetVar = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdSetVar = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdDIO = New System.Windows.Forms.Button()
        Me.txtVal = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Waci
        '
        Me.Waci.BackColor = System.Drawing.SystemColors.Control
        Me.Waci.CenterStatus = True
        Me.Waci.Hostname = ""
        Me.Waci.IPAddress = "203.0.113.41"
        Me.Waci.Location = New System.Drawing.Point(27, 97)
        Me.Waci.Name = "Waci"
        Me.Waci.ShowImage = True
        Me.Waci.Size = New System.Drawing.Size(113, 76)
        Me.Waci.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Waci)
        Me.Panel1.Location = New System.Drawing.Point(280, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(173, 229)
        Me.Panel1.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(7, 180)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(160, 42)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Use the code provided on the buttons as a template for your application."
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(7, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(160, 83)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "This is where you would make the connection to the WACI you want to control. " & _
        vbLf & vbCr & vbLf & vbCr & "Just type it's IP address into the Component Properties."
        '
        'cmdSerial
        '
        Me.cmdSerial.Location = New System.Drawing.Point(7, 7)
        Me.cmdSerial.Name = "cmdSerial"
        Me.cmdSerial.Size = New System.Drawing.Size(62, 20)
        Me.cmdSerial.TabIndex = 4
        Me.cmdSerial.Text = "Serial"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Waci.Serial.Send(1, ""string"")"
        '
        'cmdEvent
        '
        Me.cmdEvent.Location = New System.Drawing.Point(7, 49)
        Me.cmdEvent.Name = "cmdEvent"
        Me.cmdEvent.Size = New System.Drawing.Size(65, 19)
        Me.cmdEvent.TabIndex = 6
        Me.cmdEvent.Text = "Run Event"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(238, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Waci.Events.TriggerEventByName(""myEvent"")"
        '
        'cmdIR
        '
        Me.cmdIR.Location = New System.Drawing.Point(153, 7)
        Me.cmdIR.Name = "cmdIR"
        Me.cmdIR.Size = New System.Drawing.Size(63, 20)
        Me.cmdIR.TabIndex = 8
        Me.cmdIR.Text = "IR"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(153, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(213, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Waci.IR.SendCommand(1, ""VCR"", ""play"")"
        '
        'cmdRelay
        '
        Me.cmdRelay.Location = New System.Drawing.Point(7, 90)
        Me.cmdRelay.Name = "cmdRelay"
        Me.cmdRelay.Size = New System.Drawing.Size(62, 20)
        Me.cmdRelay.TabIndex = 10
        Me.cmdRelay.Text = "Relay"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(118, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Waci.Relay.relayOn(1)"
        '
        'cmdLog
        '
        Me.cmdLog.Location = New System.Drawing.Point(7, 132)
        Me.cmdLog.Name = "cmdLog"
        Me.cmdLog.Size = New System.Drawing.Size(62, 20)
        Me.cmdLog.TabIndex = 12
        Me.cmdLog.Text = "Read Log"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 153)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(213, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Waci.Logs.ReadFile(""logname"", maxsize)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 194)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(188, 16)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Waci.General.GetFirmwareVersion()"
        '
        'cmdFirmware
        '
        Me.cmdFirmware.Location = New System.Drawing.Point(7, 173)
        Me.cmdFirmware.Name = "cmdFirmware"
        Me.cmdFirmware.Size = New System.Drawing.Size(89, 20)
        Me.cmdFirmware.TabIndex = 14
        Me.cmdFirmware.Text = "Get Firmware"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 236)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 16)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Waci.Variables.ReadVariable(""myVariable"")"
        '
        'cmdGetVar
        '
        Me.cmdGetVar.Location = New System.Drawing.Point(7, 215)
        Me.cmdGetVar.Name = "cmdGetVar"
        Me.cmdGetVar.Size = New System.Drawing.Size(62, 20)
        Me.cmdGetVar.TabIndex = 16
        Me.cmdGetVar.Text = "Get Var"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 277)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(274, 16)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Waci.Variables.SetVariable(""myVariable"", txtVal.Text)"
        '
        'cmdSetVar
        '
        Me.cmdSetVar.Location = New System.Drawing.Point(7, 257)
        Me.cmdSetVar.Name = "cmdSetVar"
        Me.cmdSetVar.Size = New System.Drawing.Size(62, 19)
        Me.cmdSetVar.TabIndex = 18
        Me.cmdSetVar.Text = "Set Var"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 319)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(97, 16)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Waci.DIO.Read(1)"
        '
        'cmdDIO
        '
        Me.cmdDIO.Location = New System.Drawing.Point(7, 298)
        Me.cmdDIO.Name = "cmdDIO"
        Me.cmdDIO.Size = New System.Drawing.Size(62, 20)
        Me.cmdDIO.TabIndex = 20
        Me.cmdDIO.Text = "DIO Read"
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(73, 257)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(140, 20)
        Me.txtVal.TabIndex = 22
        Me.txtVal.Text = "1"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(459, 346)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cmdDIO)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdSetVar)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdGetVar)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdFirmware)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdLog)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdRelay)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdIR)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdEvent)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdSerial)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "Form1"
        Me.Text = "WACI VB.NET Component Demo"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
