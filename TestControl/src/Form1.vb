''' <summary>
''' A test form where each button makes one call into the Waci component (serial, events, IR, relay,
''' logs, firmware, variables or digital I/O) and shows most returned values with MsgBox. Failures
''' that Waci reports through its Error event are shown in an error dialog. On load, the form also
''' sends IR data and shows the result.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Splits the failure into a summary and a detail. The summary is the failing method name, a
    ''' blank line, then e.Message. The detail is "Error code: " plus e.ErrorCode, a blank line,
    ''' then e.Description.
    ''' </summary>
    Private Sub Waci_Error(ByVal sender As Object, ByVal e As Jalvivex.WACI.ErrorArgs) Handles Waci.Error
        Dim msgText As String
        Dim detailText As String

        msgText = e.Method & " failed." & vbCrLf & vbCrLf
        msgText = msgText & e.Message

        detailText = "Error code: " & e.ErrorCode & vbCrLf & vbCrLf
        detailText = detailText & e.Description

        Jalvivex.Dialog.ShowError("Error", msgText, detailText)

    End Sub
    Private Sub cmdSerial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSerial.Click
        Waci.Serial.Send(1, "string")
    End Sub

    Private Sub cmdEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEvent.Click
        Waci.Events.TriggerEventByName("myEvent")
    End Sub

    Private Sub cmdIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIR.Click
        Waci.IR.SendCommand(1, "VCR", "play")
    End Sub

    Private Sub cmdRelay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRelay.Click
        ' Switches relay 1 on and then straight off, so after each click the relay is left off.
        Waci.Relay.On(1)
        Waci.Relay.Off(1)
    End Sub

    Private Sub cmdLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLog.Click
        MsgBox(Waci.Logs.ReadFile("logname", 30))
    End Sub

    Private Sub cmdFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFirmware.Click
        MsgBox(Waci.General.GetFirmwareVersion())
    End Sub

    Private Sub cmdGetVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetVar.Click
        MsgBox(Waci.Variables.ReadVariable("myVariable"))
    End Sub

    Private Sub cmdSetVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetVar.Click
        ' Writes the text box contents unchanged, even when the box is empty.
        Waci.Variables.WriteVariable("myVariable", txtVal.Text)
    End Sub

    Private Sub cmdDIO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDIO.Click
        MsgBox(Waci.DIO.Read(1))
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every form load, before any button can be clicked.
        MsgBox(Waci.IR.SendData(1, "0000", "0000"))
    End Sub
End Class
