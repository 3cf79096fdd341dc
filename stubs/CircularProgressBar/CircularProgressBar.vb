' Stand-in for the CircularProgressBar and WinFormAnimation packages, which NuGet does not serve here:
' a control that draws a progress ring with centred text, holding only the members the updater uses.
Namespace WinFormAnimation
    Public Enum KnownAnimationFunctions
        Liner
    End Enum
End Namespace

Namespace CircularProgressBar
    Public Class CircularProgressBar
        Inherits Control

        Private intValue As Integer
        Private strSuperscript As String = ""

        ''' <summary>
        ''' AnimationFunction, AnimationSpeed, MarqueeAnimationSpeed and Style are only stored here
        ''' and never read, so unlike the package this stub neither animates a change of Value nor
        ''' spins in marquee style.
        ''' </summary>
        Public Property AnimationFunction As WinFormAnimation.KnownAnimationFunctions
        Public Property AnimationSpeed As Integer
        Public Property MarqueeAnimationSpeed As Integer
        Public Property Style As ProgressBarStyle
        Public Property InnerColor As Color
        Public Property InnerMargin As Integer
        Public Property InnerWidth As Integer
        Public Property OuterColor As Color
        Public Property OuterMargin As Integer
        Public Property OuterWidth As Integer
        Public Property ProgressColor As Color
        Public Property ProgressWidth As Integer
        Public Property StartAngle As Integer
        Public Property SecondaryFont As Font
        Public Property SubscriptColor As Color
        Public Property SubscriptMargin As Padding
        Public Property SubscriptText As String
        Public Property SuperscriptColor As Color
        Public Property SuperscriptMargin As Padding
        Public Property TextMargin As Padding

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Value As Integer
            Get
                Return intValue
            End Get
            Set(value As Integer)
                intValue = value
                Invalidate()
            End Set
        End Property

        Public Property SuperscriptText As String
            Get
                Return strSuperscript
            End Get
            Set(value As String)
                strSuperscript = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim intSide = Math.Min(Width, Height) - 1
            Dim rect As New Rectangle((Width - intSide) \ 2, (Height - intSide) \ 2, intSide, intSide)
            rect.Inflate(-OuterMargin, -OuterMargin)
            If OuterWidth > 0 Then
                rect.Inflate(-OuterWidth \ 2, -OuterWidth \ 2)
                Using pen As New Pen(OuterColor, OuterWidth)
                    g.DrawEllipse(pen, rect)
                End Using
                rect.Inflate(-OuterWidth \ 2, -OuterWidth \ 2)
            End If
            Dim ring = Rectangle.Inflate(rect, -ProgressWidth \ 2, -ProgressWidth \ 2)
            Using brush As New SolidBrush(InnerColor)
                g.FillEllipse(brush, Rectangle.Inflate(rect, -InnerMargin, -InnerMargin))
            End Using
            Using pen As New Pen(ProgressColor, ProgressWidth)
                ' The sweep is taken as Value out of a fixed 100, with no Minimum or Maximum, and
                ' it is drawn at once on each repaint.
                If intValue > 0 Then g.DrawArc(pen, ring, StartAngle, 360.0F * intValue / 100)
            End Using

            Dim sizeText = g.MeasureString(Text, Font)
            Dim fltX = (Width - sizeText.Width) / 2 + TextMargin.Left - TextMargin.Right
            Dim fltY = (Height - sizeText.Height) / 2 + TextMargin.Top - TextMargin.Bottom
            Using brush As New SolidBrush(ForeColor)
                g.DrawString(Text, Font, brush, fltX, fltY)
            End Using
            Using brush As New SolidBrush(SuperscriptColor)
                g.DrawString(strSuperscript, If(SecondaryFont, Font), brush, fltX + sizeText.Width + SuperscriptMargin.Left, fltY + SuperscriptMargin.Top)
            End Using
        End Sub
    End Class
End Namespace
