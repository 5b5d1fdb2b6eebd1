Partial Public Class UserControl1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private mIP As String = "10.10.10.10"
    Private mHost As String = ""
    Private bStatus As Boolean = True
    Private bCenterStatus As Boolean = True
    Private mShowIm As Boolean = True

    <System.ComponentModel.Description("The IP Address of the WACI."), System.ComponentModel.DefaultValue("10.10.10.10")> Public Property IPAddress() As String
        Get
            Return mIP
        End Get
        Set(ByVal Value As String)
            mIP = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("The Hostname of the WACI - not yet implemented.")> Public Property Hostname() As String
        Get
            Return mHost
        End Get
        Set(ByVal Value As String)
            mHost = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Show the Waci Image or not.")> Public Property ShowImage() As Boolean
        Get
            Return mShowIm
        End Get
        Set(ByVal Value As Boolean)
            mShowIm = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Determines whether to center the text/indicator.")> Public Property CenterStatus() As Boolean
        Get
            Return bCenterStatus
        End Get
        Set(ByVal Value As Boolean)
            bCenterStatus = Value
            Invalidate()
        End Set
    End Property

    Private Function Distance(ByVal X1 As Integer, ByVal Y1 As Integer, _
                    ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
        ' This simply calculates the distance between 2 cartesian points.

        Return Math.Sqrt((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2)

    End Function

    Private Sub UserControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Picture size and centering both depend on the control's size.
        Invalidate()

    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(pe)

        Dim g As Graphics = pe.Graphics
        Dim iStart As Integer = 0
        Dim sFont As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim b As Brush = New SolidBrush(Color.Black)

        Dim stringSize As Single = g.MeasureString(mIP, sFont).Width
        Dim FontSize As Single = g.MeasureString(mIP, sFont).Height

        ' Lets figure a good ratio for height and width of the picture
        ' See, I'm not the only one who plays with ratios!

        ' I couldn't use the Height and Width of lilWaci since it was not
        ' editable.  I decided to resize it to my needs after finding the
        ' ration that the original file was at.  I lost quality this way,
        ' but it's still quite legible.
        ' The original File was 1020w x 1124h.

        ' It doesn't so much matter what the Final size is, except that
        ' it lends to nice fractions.

        If ShowImage Then
            Dim cWaci As Image = lilWaci.Image
            ' The picture gets whatever height is left after one line of text, so the address row
            ' still fits below it.
            Dim FinalHeight As Single = (Me.Height - FontSize)
            ' Width follows from height to keep the picture's proportions, e.g. if FinalHeight is
            ' 104, FinalWidth is about 94.4.
            Dim FinalWidth As Single = (FinalHeight * 0.9074)
            ' Centers the picture, e.g. with Width 200 and FinalWidth 94.4, 100 - 47 gives a left
            ' edge at 53.
            Dim iMargin As Integer = CInt(Me.Width / 2) - CInt(FinalWidth / 2)

            g.DrawImage(cWaci, iMargin, iStart, FinalWidth, FinalHeight)
            ' The text goes right under the picture, or at the top when no picture is shown.
            iStart = (FinalHeight)
        End If

        ' Since the FontSize (height) at this point is the size of the 
        ' whole string, we need to half it to center the text.

        FontSize = (FontSize / 2)

        Dim iMargin2 As Integer = 0
        ' Centering counts the text plus the dot, whose diameter is half a line height.
        If bCenterStatus Then iMargin2 = CInt(Me.Width / 2) - CInt((stringSize + FontSize) / 2)
        g.DrawString(mIP, sFont, b, iMargin2, iStart)
        b.Dispose()

        If bStatus Then
            b = New SolidBrush(Color.Green)
        Else : b = New SolidBrush(Color.Red)
        End If

        ' With a diameter of half the line height and a top a quarter of the way down, the dot
        ' sits at the middle of the text line.
        g.FillEllipse(b, stringSize + iMargin2, iStart + FontSize / 2, FontSize, FontSize)

        b.Dispose()
        sFont.Dispose()

    End Sub

End Class
