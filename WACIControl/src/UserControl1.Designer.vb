Partial Public Class UserControl1
    Inherits System.Windows.Forms.Control

#Region " Windows Form Designer generated code "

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
    Friend WithEvents lilWaci As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserControl1))
        Me.lilWaci = New System.Windows.Forms.PictureBox
        '
        'lilWaci
        '
        Me.lilWaci.Image = CType(resources.GetObject("lilWaci.Image"), System.Drawing.Image)
        Me.lilWaci.Location = New System.Drawing.Point(17, 17)
        Me.lilWaci.Name = "lilWaci"
        Me.lilWaci.TabIndex = 0
        Me.lilWaci.TabStop = False

    End Sub

#End Region

End Class
