''' <summary>
''' Shows a UserControl1 on a form with the address given as the first argument (else its default).
''' </summary>
Public Module Example
    Public Sub Main(ByVal args() As String)
        Dim form As New Form()
        form.Text = "UserControl1 example"
        Dim waci As New WACIControl.UserControl1()
        If args.Length > 0 Then waci.IPAddress = args(0)
        waci.Size = New Size(160, 130)
        form.Controls.Add(waci)
        Application.Run(form)
    End Sub
End Module
