Partial Class WACI
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lilWaci As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ResourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WACI))
        Me.lilWaci = New System.Windows.Forms.PictureBox()
        Me.lilWaci.Image = CType(ResourceManager.GetObject("lilWaci.Image"), System.Drawing.Image)
        Me.lilWaci.Location = New System.Drawing.Point(17, 17)
        Me.lilWaci.Name = "lilWaci"
        Me.lilWaci.TabIndex = 0
        Me.lilWaci.TabStop = False

    End Sub

End Class
