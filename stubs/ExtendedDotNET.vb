' Stand-in for the third-party ExtendedDotNET controls library, which is not to be had here: a small
' working replacement. Panel is a Panel that paints the gradient background, the caption bar (text, icon,
' gradient) and the border that the designers set.
Imports System.Drawing.Drawing2D

Namespace ExtendedDotNET.Controls

    ''' <summary>Border styles of the panel.</summary>
    Public Enum BorderStyle
        FixedSingle = 1
        Flat = 2
        Bevel = 3
        Style3D = 4
        Rounded = 5
        ThinSolid = 6
        OfficeXP = 7
        Office2003 = 8
        Style2 = 9
        Style2003 = 10
        System = 11
        Theme = 12
        VisualStudioNet = 13
    End Enum

End Namespace

Namespace ExtendedDotNET.Controls.Panels

    ''' <summary>A Panel with a gradient background, an optional caption bar and a border.</summary>
    Public Class Panel
        Inherits System.Windows.Forms.Panel

        Private _border As Boolean = True
        Private _borderColor As Color = Color.Gray
        Private _borderWidth As Integer = 1
        Private _caption As Boolean = True
        Private _captionBeginColor As Color = Color.White
        Private _captionEndColor As Color = Color.LightSteelBlue
        Private _captionGradientDirection As LinearGradientMode = LinearGradientMode.Horizontal
        Private _captionHeight As Integer = 24
        Private _captionText As String = ""
        Private _captionTextAlignment As StringAlignment = StringAlignment.Near
        Private _captionTextColor As Color = Color.Black
        Private _gradientDirection As LinearGradientMode = LinearGradientMode.Horizontal
        Private _gradientStart As Color = SystemColors.Control
        Private _gradientEnd As Color = SystemColors.Control
        Private _iconVisible As Boolean
        Private _panelIcon As Icon
        Private _style As ExtendedDotNET.Controls.BorderStyle = ExtendedDotNET.Controls.BorderStyle.FixedSingle
        Private _textAntialias As Boolean = True

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        ''' <summary>Whether the border is drawn.</summary>
        Public Property Border() As Boolean
            Get
                Return _border
            End Get
            Set(ByVal value As Boolean)
                _border = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Colour of the border.</summary>
        Public Property BorderColor() As Color
            Get
                Return _borderColor
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Width of the border in pixels.</summary>
        Public Property BorderWidth() As Integer
            Get
                Return _borderWidth
            End Get
            Set(ByVal value As Integer)
                _borderWidth = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Whether the caption bar is drawn.</summary>
        Public Property Caption() As Boolean
            Get
                Return _caption
            End Get
            Set(ByVal value As Boolean)
                _caption = value
                Invalidate()
            End Set
        End Property

        ''' <summary>First colour of the caption gradient.</summary>
        Public Property CaptionBeginColor() As Color
            Get
                Return _captionBeginColor
            End Get
            Set(ByVal value As Color)
                _captionBeginColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Second colour of the caption gradient.</summary>
        Public Property CaptionEndColor() As Color
            Get
                Return _captionEndColor
            End Get
            Set(ByVal value As Color)
                _captionEndColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Direction of the caption gradient.</summary>
        Public Property CaptionGradientDirection() As LinearGradientMode
            Get
                Return _captionGradientDirection
            End Get
            Set(ByVal value As LinearGradientMode)
                _captionGradientDirection = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Height of the caption bar in pixels.</summary>
        Public Property CaptionHeight() As Integer
            Get
                Return _captionHeight
            End Get
            Set(ByVal value As Integer)
                _captionHeight = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Text of the caption bar.</summary>
        Public Property CaptionText() As String
            Get
                Return _captionText
            End Get
            Set(ByVal value As String)
                _captionText = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>Horizontal alignment of the caption text.</summary>
        Public Property CaptionTextAlignment() As StringAlignment
            Get
                Return _captionTextAlignment
            End Get
            Set(ByVal value As StringAlignment)
                _captionTextAlignment = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Colour of the caption text.</summary>
        Public Property CaptionTextColor() As Color
            Get
                Return _captionTextColor
            End Get
            Set(ByVal value As Color)
                _captionTextColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Direction of the background gradient.</summary>
        Public Property GradientDirection() As LinearGradientMode
            Get
                Return _gradientDirection
            End Get
            Set(ByVal value As LinearGradientMode)
                _gradientDirection = value
                Invalidate()
            End Set
        End Property

        ''' <summary>First colour of the background gradient.</summary>
        Public Property GradientStart() As Color
            Get
                Return _gradientStart
            End Get
            Set(ByVal value As Color)
                _gradientStart = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Second colour of the background gradient.</summary>
        Public Property GradientEnd() As Color
            Get
                Return _gradientEnd
            End Get
            Set(ByVal value As Color)
                _gradientEnd = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Whether PanelIcon is drawn in the caption bar.</summary>
        Public Property IconVisible() As Boolean
            Get
                Return _iconVisible
            End Get
            Set(ByVal value As Boolean)
                _iconVisible = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Icon of the caption bar.</summary>
        Public Property PanelIcon() As Icon
            Get
                Return _panelIcon
            End Get
            Set(ByVal value As Icon)
                _panelIcon = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Border style; None draws no border.</summary>
        Public Property Style() As ExtendedDotNET.Controls.BorderStyle
            Get
                Return _style
            End Get
            Set(ByVal value As ExtendedDotNET.Controls.BorderStyle)
                _style = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Whether the caption text is drawn anti-aliased.</summary>
        Public Property TextAntialias() As Boolean
            Get
                Return _textAntialias
            End Get
            Set(ByVal value As Boolean)
                _textAntialias = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Dim rect As Rectangle = ClientRectangle
            If rect.Width < 1 OrElse rect.Height < 1 Then Exit Sub
            Using brush As New LinearGradientBrush(rect, _gradientStart, _gradientEnd, _gradientDirection)
                e.Graphics.FillRectangle(brush, rect)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            If _caption AndAlso _captionHeight > 0 AndAlso Width > 0 Then
                Dim capRect As New Rectangle(0, 0, Width, _captionHeight)
                Using brush As New LinearGradientBrush(capRect, _captionBeginColor, _captionEndColor, _captionGradientDirection)
                    g.FillRectangle(brush, capRect)
                End Using
                Dim textLeft As Integer = 4
                If _iconVisible AndAlso _panelIcon IsNot Nothing Then
                    Dim size As Integer = Math.Min(16, _captionHeight - 2)
                    g.DrawIcon(_panelIcon, New Rectangle(4, (_captionHeight - size) \ 2, size, size))
                    textLeft += size + 4
                End If
                g.TextRenderingHint = If(_textAntialias, Drawing.Text.TextRenderingHint.AntiAlias, Drawing.Text.TextRenderingHint.SystemDefault)
                Using sf As New StringFormat(StringFormatFlags.NoWrap)
                    sf.Alignment = _captionTextAlignment
                    sf.LineAlignment = StringAlignment.Center
                    Using textBrush As New SolidBrush(_captionTextColor)
                        g.DrawString(_captionText, Font, textBrush, New RectangleF(textLeft, 0, Width - textLeft - 4, _captionHeight), sf)
                    End Using
                End Using
            End If
            If _border AndAlso _borderWidth > 0 Then
                Using pen As New Pen(_borderColor, _borderWidth)
                    pen.Alignment = PenAlignment.Inset
                    g.DrawRectangle(pen, New Rectangle(0, 0, Width - 1, Height - 1))
                End Using
            End If
        End Sub
    End Class

End Namespace
